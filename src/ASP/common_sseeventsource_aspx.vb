' Serves the Common_SSEEventSource page at ~/Common/SSEEventSource.aspx: the constructor builds
' the two file dependencies once into shared fields, and FrameworkInitialize then attaches them to
' each instance, sets culture and turns on request validation.
Namespace ASP
    Public Class common_sseeventsource_aspx
        Inherits Global.Common_SSEEventSource

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Common/SSEEventSource.aspx"
            ' The shared flag makes only the first instance build the dependency object, which
            ' later instances reuse.
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/Common/SSEEventSource.aspx"
                dependencies(1) = "~/Common/SSEEventSource.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' False turns off by-name event wiring; the base page's Load handler is still bound by its
        ''' Handles clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As common_sseeventsource_aspx)
            Me.InitializeCulture()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Later reads of form, query string or cookie values will throw if they hold
            ' potentially dangerous input.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 5381
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
