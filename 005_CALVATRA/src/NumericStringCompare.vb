Option Strict On
Option Explicit On

''' <summary>
''' Orders strings shorter-first and compares text only when lengths match, so digit strings without
''' signs or leading zeros sort numerically, with "9" before "10".
''' </summary>
Public Class NumericStringCompare
    Implements System.Collections.IComparer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim s1 As String = CType(x, String)
        Dim s2 As String = CType(y, String)
        Dim len1 As Integer = s1.Length
        Dim len2 As Integer = s2.Length
        If len1 = len2 Then
            ' Equal lengths fall back to culture-sensitive, case-sensitive String.Compare.
            Return String.Compare(s1, s2)
        ElseIf len1 < len2 Then
            Return -1
        Else
            Return 1
        End If

    End Function

End Class
