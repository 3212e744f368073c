' Runs the page's class, as the web server calls it, in an ASP.NET domain hosted on the site folder src/.
Public Class Tests
    Inherits MarshalByRefObject

    Shared Function Main() As Integer
        Dim site As String = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "..")
        Return CType(ApplicationHost.CreateApplicationHost(GetType(Tests), "/", site), Tests).Run()
    End Function

    Function Run() As Integer
        Dim failed As Integer = 0, tests As Func(Of Boolean)() = {AddressOf StreamSendsEachNewValue, AddressOf ErrorIsLogged}
        For Each test As Func(Of Boolean) In tests
            Try
                If test() Then Continue For
            Catch ex As Exception
                Console.WriteLine(ex)
            End Try
            Console.WriteLine("FAILED: " & test.Method.Name)
            failed += 1
        Next
        Console.WriteLine($"{tests.Length - failed} passed, {failed} failed")
        Return failed
    End Function

    Function Serve(ByVal items As SessionStateItemCollection, ByVal writer As StringWriter) As HttpContext
        Dim context As New HttpContext(New SimpleWorkerRequest("Common/SSEEventSource.aspx", "", writer))
        SessionStateUtility.AddHttpSessionStateToContext(context, New HttpSessionStateContainer("test", items, Nothing, 1, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = context
        context.Handler = New ASP.common_sseeventsource_aspx()
        context.Handler.ProcessRequest(context)
        Return context
    End Function

    ' Takes the page's minute while another thread sets PrData to "alpha" and "" by turns, then "beta".
    Function StreamSendsEachNewValue() As Boolean
        Dim items As New SessionStateItemCollection, writer As New StringWriter
        items("PrData") = ""
        Call New Thread(Sub()
                            For i As Integer = 0 To 40
                                Thread.Sleep(50)
                                items("PrData") = If(i = 40, "beta", If(i Mod 2 = 0, "alpha", ""))
                            Next
                        End Sub).Start()
        Dim context As HttpContext = Serve(items, writer)
        Return writer.ToString() = $"data: alpha{vbLf}{vbLf}data: beta{vbLf}{vbLf}" AndAlso context.Response.ContentType = "text/event-stream" AndAlso
            TypeOf context.Handler Is IReadOnlySessionState ' so that the session module locks out no request that sets PrData
    End Function

    ' An Integer PrData fails the page's comparison with "".
    Function ErrorIsLogged() As Boolean
        Dim log As String = HttpRuntime.AppDomainAppPath & "ErrorLog.txt", items As New SessionStateItemCollection
        Dim before As String = If(File.Exists(log), File.ReadAllText(log), "")
        items("PrData") = 42
        Dim context As HttpContext = Serve(items, New StringWriter)
        Dim entry As String = File.ReadAllText(log).Substring(before.Length)
        Return entry.Contains("Page_Load") AndAlso entry.Contains("Exception Path : " & context.Request.RawUrl)
    End Function

End Class
