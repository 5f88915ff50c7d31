''' <summary>
''' On load, narrows lblComedor to the form width minus 100, shows formPrincipal modally, then
''' closes once it returns.
''' </summary>
Public Class FormFondo

    Private Sub FormFondo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblComedor.Width = Me.Width - 100
        formPrincipal.ShowDialog()
        Close()

    End Sub

    Private Sub FormFondo_MaximumSizeChanged(sender As Object, e As EventArgs) Handles Me.MaximumSizeChanged
        MessageBox.Show(CStr(Width))
    End Sub
End Class
