''' <summary>
''' Mono's System.Web does not wait for the pages' Async Sub handlers, so what they do after their
''' first Await would be lost. For each page request this installs a SynchronizationContext that
''' counts the Async Subs still running and, at the page's PreRender, runs their continuations on
''' the request thread until none is left. Registered in Web.config.
''' </summary>
Public Class AsyncPageModule
    Implements IHttpModule

    Public Sub Init(aplicacion As HttpApplication) Implements IHttpModule.Init
        AddHandler aplicacion.PreRequestHandlerExecute,
            Sub(sender As Object, e As EventArgs)
                Dim pagina As Page = TryCast(aplicacion.Context.Handler, Page)
                If pagina Is Nothing Then Return
                Dim contexto As New ContextoDePeticion
                SynchronizationContext.SetSynchronizationContext(contexto)
                AddHandler pagina.PreRender, Sub(s As Object, a As EventArgs) contexto.EjecutarPendientes()
            End Sub
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

    Private Class ContextoDePeticion
        Inherits SynchronizationContext

        Private ReadOnly pendientes As New Collections.Concurrent.BlockingCollection(Of Action)
        Private operaciones As Integer

        Public Overrides Sub OperationStarted()
            Interlocked.Increment(operaciones)
        End Sub

        Public Overrides Sub OperationCompleted()
            Interlocked.Decrement(operaciones)
        End Sub

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            pendientes.Add(Sub() d(state))
        End Sub

        Public Sub EjecutarPendientes()
            While Volatile.Read(operaciones) > 0
                pendientes.Take()()
            End While
        End Sub
    End Class

End Class
