Public Class GenFunction

    ' Appends an entry to ErrorLog.txt in the site's folder.
    Public Sub AddToLogFile(ByVal str_Message As String, ByVal ex As Exception, ByVal str_Info1 As String, ByVal str_Info2 As String)
        IO.File.AppendAllText(IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "ErrorLog.txt"),
                              DateTime.Now & " " & str_Message & " " & str_Info1 & " " & str_Info2 & vbNewLine & ex.ToString() & vbNewLine)
    End Sub

End Class
