' Connects to the running program on this machine, prints its numeric values, sets the region of
' interest and prints the frame number.
Module Program
    Sub Main()
        Dim client As New CALVATRAClientHLL()
        If Not client.LowLevelClient.IsConnected Then
            Console.WriteLine("The program is not running on this machine.")
            Return
        End If
        client.RefreshNumericalValues()
        Console.WriteLine("Peak:           {0} x {1}", client.PeakLocationX, client.PeakLocationY)
        Console.WriteLine("Centroid:       {0} x {1}", client.CentroidLocationX, client.CentroidLocationY)
        Console.WriteLine("4 Sigma:        {0} x {1}", client.FourSigmaX, client.FourSigmaY)
        Console.WriteLine("Knife edge:     {0} x {1}", client.KnifeEdgeX, client.KnifeEdgeY)
        Console.WriteLine("13.5% of peak:  {0} x {1}", client.PercentOfPeakX, client.PercentOfPeakY)
        Console.WriteLine("Total power:    {0}", client.PropertyTotalPower)
        ' The table has an Azimuth row only when it is ticked and the axes are the beam axes.
        Dim azimuth As Double
        If client.GetAzimuth(azimuth) = 0 Then
            Console.WriteLine("Azimuth:        {0}", azimuth)
        Else
            Console.WriteLine("Azimuth:        not shown in the numeric display")
        End If
        client.RegionOfInterestEnable = True
        client.RegionOfInterestCenterX = 0
        client.RegionOfInterestCenterY = 0
        client.RegionOfInterestSizeX = 2
        client.RegionOfInterestSizeY = 2
        Console.WriteLine("Region of interest: {0} x {1} at ({2}, {3})", client.RegionOfInterestSizeX, client.RegionOfInterestSizeY, client.RegionOfInterestCenterX, client.RegionOfInterestCenterY)
        Console.WriteLine("Frame number:   {0}", client.GetFrameNumber())
    End Sub
End Module
