Imports System.Data.OleDb

Public Class formCFG
    ''' <summary>
    ''' Set True by the motor, database and server change handlers and reset to False at the end of
    ''' Load; btnProbar reloads the clock list only while it is True. User and password edits do not
    ''' set it.
    ''' </summary>
    Public bCambio As Boolean


    ''' <summary>
    ''' Pauses formPrincipal's two timers while the controls are filled from oSistemaCFG and the
    ''' clock list is read from the database. The timers are turned back on afterwards.
    ''' </summary>
    Private Sub formCFG_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        formPrincipal.Timer1.Enabled = False
        formPrincipal.Timer2.Enabled = False

        cbMotor.Items.Clear()
        cbMotor.Items.Add(bdPG)
        cbMotor.Items.Add(bdSQL)
        cbMotor.Items.Add(bdORA)
        cbMotor.Items.Add(bdFB)
        ' Assigning Text here and to the text boxes below raises the change handlers, which set
        ' bCambio to True. That is why Load resets bCambio as its last step.
        cbMotor.Text = oSistemaCFG.motorCC
        txtServer.Text = oSistemaCFG.serverCC
        txtBD.Text = oSistemaCFG.bdCC
        txtUser.Text = oSistemaCFG.userCC
        txtClave.Text = oSistemaCFG.passCC

        ' Dispositivo is compared with three constants. If it matches none of them, this code
        ' checks no radio button.
        If oSistemaCFG.Dispositivo = dUru9 Then
            rbUru9.Checked = True
        End If
        If oSistemaCFG.Dispositivo = dUru10 Then
            rbUru10.Checked = True
        End If
        If oSistemaCFG.Dispositivo = dTarjeta Then
            rbTarjeta.Checked = True
        End If
        ' The flags are stored as "S" or "N". Any value other than "S" leaves the check box in its
        ' designer state.
        If oSistemaCFG.ImprimirPrecio = "S" Then
            chkImprimirPrecio.Checked = True
        End If
        If oSistemaCFG.ImprimirTicket = "S" Then
            chkImprimirTicket.Checked = True
        End If

        If oSistemaCFG.UltimosConsumos = "S" Then
            chkConsumos.Checked = True
        End If
        If oSistemaCFG.maximizarListas = "S" Then
            chkMaximizar.Checked = True
        End If


        cbReloj.Items.Clear()
        Dim oDR As OleDbDataReader
        Dim oCMD As New OleDbCommand
        oCMD.Connection = oCNX

        Try
            ' Reuses the shared connection and opens it only when it is closed. It is left open
            ' after the query.
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            ' Lists only clocks with no fecha_baja and with id_tipo_reloj 6. The combo holds
            ' descriptions, and the description text is what gets saved as Reloj.
            oCMD.CommandText = "Select * from reloj where fecha_baja is null and id_tipo_reloj = 6"

            oDR = oCMD.ExecuteReader()

            Do While oDR.Read
                cbReloj.Items.Add(oDR.Item("descripcion"))
            Loop
            oDR.Close()

        Catch ex As Exception
            ' A failed query only shows a message. Load continues, so the stored Reloj text is
            ' still shown and the timers are still re-enabled even when the list is empty.
            MessageBox.Show("Error al conectar a la base de datos. Error: " & ex.Message & ". CMD: " & oCMD.CommandText, "Error de conexion de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        cbReloj.Text = oSistemaCFG.Reloj

        formPrincipal.Timer1.Enabled = True
        formPrincipal.Timer2.Enabled = True

        bCambio = False
    End Sub

    ''' <summary>
    ''' Closes and replaces the shared oCNX with a new connection built from the values currently on
    ''' screen. Code that uses oCNX afterwards therefore uses this connection. On success, it
    ''' reloads the clock list only when bCambio is True.
    ''' </summary>
    Private Sub btnProbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProbar.Click
        Dim oCMD As New OleDbCommand

        Try
            If oCNX IsNot Nothing Then oCNX.Close()
            oCNX = New OleDbConnection
            Select Case cbMotor.Text
                Case bdSQL
                    oCNX.ConnectionString = "Provider=SQLOLEDB;Server=" & txtServer.Text & ";Database=" & txtBD.Text & ";Uid=" & txtUser.Text & ";Pwd=" & txtClave.Text & ";"
                Case bdPG
                    oCNX.ConnectionString = "Provider=PostgreSQL OLE DB Provider;Data Source=" & txtServer.Text & ";location=" & txtBD.Text & ";User ID=" & txtUser.Text & ";password=" & txtClave.Text & ";"
                Case bdORA
                    ' For Oracle the database field becomes the Data Source, and the server field
                    ' is not used.
                    oCNX.ConnectionString = "Provider=msdaora;Data Source=" & txtBD.Text & ";User Id=" & txtUser.Text & ";Password=" & txtClave.Text & ";"
                Case bdFB

            End Select
            oCNX.Open()
            MessageBox.Show("Conexion a base de datos exitosa !!!!!.", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' The connection target changed after the form loaded, so the clocks from the new
            ' database replace the old list. Clearing the text keeps a clock chosen from the
            ' previous database from being kept by mistake.
            If bCambio Then
                cbReloj.Items.Clear()
                Dim oDR As OleDbDataReader

                If oCNX.State = ConnectionState.Closed Then
                    oCNX.Open()
                End If

                oCMD.Connection = oCNX
                oCMD.CommandText = "Select * from reloj where fecha_baja is null and id_tipo_reloj = 6"

                oDR = oCMD.ExecuteReader()

                Do While oDR.Read
                    cbReloj.Items.Add(oDR.Item("descripcion"))
                Loop
                oDR.Close()
                cbReloj.Text = ""
            End If

        Catch ex As Exception
            MessageBox.Show("Se ha producido un error al conectarse a la base de datos. Error: " & ex.Message & " Por favor verifique los datos ingresados.", "Error de conexion", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form values into oSistemaCFG, applies the layout options to formPrincipal at
    ''' once, and then rewrites info.cfg. If no device radio button is checked, Dispositivo keeps
    ''' its previous value.
    ''' </summary>
    Private Sub btnGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabar.Click
        Try
            oSistemaCFG.motorCC = Me.cbMotor.Text
            oSistemaCFG.bdCC = Me.txtBD.Text
            oSistemaCFG.serverCC = Me.txtServer.Text
            oSistemaCFG.userCC = Me.txtUser.Text
            oSistemaCFG.passCC = Me.txtClave.Text
            oSistemaCFG.Reloj = cbReloj.Text
            If rbUru9.Checked = True Then
                oSistemaCFG.Dispositivo = dUru9
            End If
            If rbUru10.Checked = True Then
                oSistemaCFG.Dispositivo = dUru10
            End If
            If rbTarjeta.Checked = True Then
                oSistemaCFG.Dispositivo = dTarjeta
            End If
            If chkImprimirPrecio.Checked Then
                oSistemaCFG.ImprimirPrecio = "S"
            Else
                oSistemaCFG.ImprimirPrecio = "N"
            End If
            If chkImprimirTicket.Checked Then
                oSistemaCFG.ImprimirTicket = "S"
            Else
                oSistemaCFG.ImprimirTicket = "N"
            End If
            If chkConsumos.Checked Then
                oSistemaCFG.UltimosConsumos = "S"
                ' The wide layout makes room for the latest-consumption list. The form grows from
                ' 856 to 1165 and moves left from x 300 to 200. lblHora, lblDato, txtDato and
                ' txtTarjeta shift right by 100 (39 to 139, 555 to 655). lblHelp shifts by 60 and
                ' lblTarea by 114.
                formPrincipal.Width = 1165
                formPrincipal.Location = New Point(200, 120)
                formPrincipal.lblHora.Location = New Point(139, 17)
                formPrincipal.lblDato.Location = New Point(181, 65)
                formPrincipal.lblHelp.Location = New Point(200, 121)
                formPrincipal.txtDato.Location = New Point(655, 68)
                formPrincipal.txtTarjeta.Location = New Point(500, 121)
                formPrincipal.lblTarea.Location = New Point(150, 49)
            Else
                oSistemaCFG.UltimosConsumos = "N"
                formPrincipal.Width = 856
                formPrincipal.Location = New Point(300, 120)
                formPrincipal.lblHora.Location = New Point(39, 17)
                formPrincipal.lblDato.Location = New Point(81, 65)
                formPrincipal.lblHelp.Location = New Point(140, 121)
                formPrincipal.txtDato.Location = New Point(555, 68)
                formPrincipal.txtTarjeta.Location = New Point(400, 121)
                formPrincipal.lblTarea.Location = New Point(36, 49)
            End If
            If chkMaximizar.Checked = True Then
                oSistemaCFG.maximizarListas = "S"
                ' In both modes each list view is 10 shorter than its panel (495/485 and 312/302).
                ' The form height changes by 185 (519 to 704) and the panels by 183.
                formPrincipal.Height = 704
                formPrincipal.panelInfo.Height = 495
                formPrincipal.panelCarta.Height = 495
                formPrincipal.lvCarta.Height = 485
                formPrincipal.Panel1.Height = 495
                formPrincipal.lvConsumo.Height = 485
                formPrincipal.Panel2.Height = 495
                formPrincipal.lvUltimosConsumos.Height = 485
            Else
                oSistemaCFG.maximizarListas = "N"
                formPrincipal.Height = 519
                formPrincipal.panelInfo.Height = 312
                formPrincipal.panelCarta.Height = 312
                formPrincipal.lvCarta.Height = 302
                formPrincipal.Panel1.Height = 312
                formPrincipal.lvConsumo.Height = 302
                formPrincipal.Panel2.Height = 312
                formPrincipal.lvUltimosConsumos.Height = 302
            End If

            ' The StreamWriter overwrites info.cfg in the application folder. Each setting is
            ' written as a key=value line, with keys named after the oSistemaCFG fields.
            Dim oTW As New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\info.cfg")


            oTW.WriteLine("serverCC=" & oSistemaCFG.serverCC)
            oTW.WriteLine("motorCC=" & oSistemaCFG.motorCC)
            oTW.WriteLine("userCC=" & oSistemaCFG.userCC)
            oTW.WriteLine("passCC=" & oSistemaCFG.passCC)
            oTW.WriteLine("bdCC=" & oSistemaCFG.bdCC)
            oTW.WriteLine("Reloj=" & oSistemaCFG.Reloj)
            oTW.WriteLine("Dispositivo=" & oSistemaCFG.Dispositivo)
            oTW.WriteLine("ImprimirPrecio=" & oSistemaCFG.ImprimirPrecio)
            oTW.WriteLine("ImprimirTicket=" & oSistemaCFG.ImprimirTicket)
            oTW.WriteLine("UltimosConsumos=" & oSistemaCFG.UltimosConsumos)
            oTW.WriteLine("maximizarListas=" & oSistemaCFG.maximizarListas)

            oTW.Close()

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message, "Rutina Grabar CFG", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here: the connection is set up first because the sync and the parameter read
    ''' both receive oCNX. After that the main form shows the parameters again and takes back focus.
    ''' Closing does not call btnGrabar, so unsaved edits never reach oSistemaCFG.
    ''' </summary>
    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click

        pConectarBD()
        fSincronizarDatos(oCNX)
        oParametrosComedor = fLeerParametrosComedor(oCNX, True)
        formPrincipal.pMostrarParametros()
        formPrincipal.pIniciarInteraccionUsuario()
        formPrincipal.btnFoco.Focus()
        Me.Close()

    End Sub

    Private Sub chkImprimirPrecio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImprimirPrecio.CheckedChanged

    End Sub

    ''' <summary>
    ''' Changing the engine marks the connection target as changed, so the next successful test
    ''' reloads the clock list.
    ''' </summary>
    Private Sub cbMotor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMotor.SelectedIndexChanged
        bCambio = True
    End Sub

    ''' <summary>
    ''' A different database name means a different clock table, so the next test rebuilds the clock
    ''' list.
    ''' </summary>
    Private Sub txtBD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBD.TextChanged

        bCambio = True

    End Sub

    ''' <summary>
    ''' A different server name also means a different clock table, so the next successful test
    ''' reloads the list.
    ''' </summary>
    Private Sub txtServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServer.TextChanged

        bCambio = True

    End Sub

    Private Sub chkConsumos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConsumos.CheckedChanged

    End Sub
End Class
