Namespace CLRUtility
    Public Class Utilitys
        ''' <summary>
        ''' Creates the folder when it is missing, then appends a timestamp and source line,
        ''' followed by the text, to fileName plus ".txt".
        ''' </summary>
        Public Shared Sub WriteErrorLogFile(ByVal folder As String, ByVal fileName As String, ByVal text As String, ByVal source As String)
            System.IO.Directory.CreateDirectory(folder)
            System.IO.File.AppendAllText(System.IO.Path.Combine(folder, fileName & ".txt"), DateTime.Now.ToString() & " " & source & vbCrLf & text & vbCrLf)
        End Sub
    End Class
End Namespace
