Namespace My

    ' Arranque de la aplicacion: FormFondo es el formulario principal; su Load muestra
    ' formPrincipal y se cierra cuando este se cierra.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ComedorVirtual.FormFondo
        End Sub

        ' FormFondo se cierra dentro de su propio Load, cuando se cierra formPrincipal. Mono muestra
        ' el formulario principal despues de ese Load y, ya desechado, lanza ObjectDisposedException:
        ' el programa ya termino.
        Protected Overrides Sub OnRun()
            Try
                MyBase.OnRun()
            Catch ex As Global.System.ObjectDisposedException When ex.ObjectName = GetType(Global.ComedorVirtual.FormFondo).FullName
            End Try
        End Sub
    End Class

End Namespace
