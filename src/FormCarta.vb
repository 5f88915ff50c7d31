''' <summary>
''' Form with an empty handler for lvCarta1 selection changes.
''' </summary>
Public Class FormCarta

    
    Private Sub lvCarta1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
End Class
