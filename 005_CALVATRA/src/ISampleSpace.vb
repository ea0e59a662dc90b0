''' <summary>
''' The sample region over which measurements are taken and results shown (see the notes at the top
''' of Application.Aperture.vb). ApertureBase implements it; no caller works through the interface,
''' so it declares no members.
''' </summary>
Friend Interface ISampleSpace
End Interface
