Imports System.Web
Imports System.Web.UI
Imports System.Web.SessionState
Public Class Common_SSEEventSource
    Inherits System.Web.UI.Page
    ' Read-only: the session is not locked, so another request can set PrData while the stream runs.
    Implements System.Web.SessionState.IReadOnlySessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim date_obj As DateTime
        Dim str_PrData As String


        date_obj = DateTime.Now

        str_PrData = ""

        Try
            Response.ContentType = "text/event-stream"

            ' The loop ends one minute after the request started, and then the connection is
            ' closed.
            Do While date_obj.AddMinutes(1) > DateTime.Now
                ' Read once a pass, as another request of the session may change it meanwhile.
                Dim obj_PrData As Object = Session("PrData")
                If obj_PrData <> "" Then
                    ' Only a changed, non-empty value is sent, so repeats are skipped.
                    If str_PrData <> obj_PrData Then
                        ' An event is a data line closed by a blank line, hence the two line
                        ' feeds.
                        Response.Write($"data: {obj_PrData}{vbLf & vbLf}")
                        str_PrData = obj_PrData
                    End If
                End If
                Response.Flush()
            Loop
            Response.Close()
        Catch ex As Exception
            Dim GenFun As New GenFunction
            GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

End Class
