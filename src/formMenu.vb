' Form whose load handler creates an OLE DB command without running it.
Imports System.Data.OleDb
Public Class formMenu

    Private Sub formMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim comando As New OleDbCommand
        Try

        Catch ex As Exception

        End Try
    End Sub
End Class
