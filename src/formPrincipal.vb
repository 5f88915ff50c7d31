' Runs a dining-hall terminal. At load it reads info.cfg, connects to the database, finds its
' terminal record and loads the menu list, then waits for a diner to be identified by fingerprint
' (disURU) or by a card number typed into txtTarjeta. Identification leads to pGenerarConsumo,
' which checks the diner's permissions and either records the scheduled automatic menu at once or
' hands control to the KeyDown handler, where Enter, + and - step through menu code, quantity,
' close and cancel. oSistemaCFG.Estado and the prompt text in lblDato together hold the dialogue
' state, and oConsumo's five menu slots hold the order until it is saved and printed through
' pImprimirTicket. Three timers retry the terminal and reader setup, reconnect the database and
' keep the clock current, while printing, cancelling and card errors end in
' pIniciarInteraccionUsuario, which reopens the identification prompt.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.OleDb

Public Class formPrincipal

    ''' <summary>
    ''' Copies the connection and terminal settings from oSistemaCFG into the status labels each
    ''' time the form gets focus, so values changed through formCFG appear once that dialog closes;
    ''' the password is not displayed.
    ''' </summary>
    Private Sub formPrincipal_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Me.lblBD.Text = mGeneral.oSistemaCFG.bdCC
        Me.lblServer.Text = mGeneral.oSistemaCFG.serverCC
        Me.lblUser.Text = mGeneral.oSistemaCFG.userCC
        Me.lblReloj.Text = mGeneral.oSistemaCFG.Reloj
        Me.lblMotor.Text = mGeneral.oSistemaCFG.motorCC
        Me.lblDispositivo.Text = mGeneral.oSistemaCFG.Dispositivo

    End Sub

    ''' <summary>
    ''' Drives the ordering dialogue from the keyboard; Load sets KeyPreview, so keys typed into
    ''' txtDato or txtTarjeta arrive here first. The sub-state is the text of lblDato: pedirMenu
    ''' expects a menu code, pedirCantidad a quantity, pedirContinuar a yes or no, and llegoMaximo
    ''' and llegoMaximoItems accept only + or -. Every branch that leaves a prompt on screen exits
    ''' at once; failures jump to the labels at the end, which show a message, pause and restore the
    ''' right prompt.
    ''' </summary>
    Private Sub formPrincipal_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim nI As Integer
        ' error_input records which of the five order slots received a quantity in this keystroke
        ' (1 to 5), stays -1 when none did, and becomes 6 once fControlConsumoMenus rejects
        ' further items; the labels at the end use it to free the slot on failure.
        Dim error_input As Integer = -1

        If e.KeyCode = Keys.Enter Then
            ' Enter with text in txtDato while ordering. Enter with an empty box, including at
            ' pedirContinuar where txtDato is hidden and cleared, goes to the Else branch further
            ' down instead.
            If mGeneral.oSistemaCFG.Estado = estCONSUMO And txtDato.Text.Length > 0 Then
                'Llega y vienen los dos datos. presiono enter para ingresar el  codigo de menu
                If lblDato.Text = pedirMenu Then

                    ' A non-numeric code, or one fBuscarMenu cannot match (negative idMenu),
                    ' reaches sigo with error_input still -1, so no slot is touched and the menu
                    ' prompt returns.
                    If IsNumeric(txtDato.Text) = True Then
                        oMenu = mGeneral.fBuscarMenu(txtDato.Text, oCNX)
                        If oMenu.idMenu >= 0 Then
                            'acualiza la tabla con los datos que ha ingreado la tarea correcta
                            If oConsumo.idMenu1 < 0 Then
                                oConsumo.idMenu1 = oMenu.idMenu
                                oConsumo.precioMenu1 = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                                oConsumo.codMenu1 = oMenu.descripcion
                            Else
                                If oConsumo.idMenu2 < 0 Then
                                    oConsumo.idMenu2 = oMenu.idMenu
                                    oConsumo.precioMenu2 = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                                    oConsumo.codMenu2 = oMenu.descripcion
                                Else
                                    If oConsumo.idMenu3 < 0 Then
                                        oConsumo.idMenu3 = oMenu.idMenu
                                        oConsumo.precioMenu3 = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                                        oConsumo.codMenu3 = oMenu.descripcion
                                    Else
                                        If oConsumo.idMenu4 < 0 Then
                                            oConsumo.idMenu4 = oMenu.idMenu
                                            oConsumo.precioMenu4 = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                                            oConsumo.codMenu4 = oMenu.descripcion

                                        Else
                                            If oConsumo.idMenu5 < 0 Then
                                                oConsumo.idMenu5 = oMenu.idMenu
                                                oConsumo.precioMenu5 = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                                                oConsumo.codMenu5 = oMenu.descripcion
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Switches to the quantity prompt; oMenu keeps the chosen menu for the
                            ' quantity limit and for the checks run on the next Enter.
                            lblDato.Text = pedirCantidad
                            lblHelp.Text = "(ENTER) confirma   (-) cancela el pedido"
                            txtDato.Text = ""
                        Else
                            GoTo sigo
                        End If
                    Else
                        GoTo sigo
                    End If
                    Exit Sub


                Else
                    'Llega y vienen los dos datos. presiono enter para ingresar la cantidad
                    If lblDato.Text = pedirCantidad And txtDato.Text.Length > 0 Then
                        ' The quantity must be numeric and no more than oMenu.cantidadPorConsumo.
                        ' With a limit of 2, typing 3 reaches sigo2 and shows "Cantidad no
                        ' permitida.", while "abc" shows "Cantidad incorrecta."; both keep the
                        ' quantity prompt.
                        If IsNumeric(txtDato.Text) = True AndAlso Val(txtDato.Text) <= oMenu.cantidadPorConsumo Then

                            ' The quantity goes to the first slot whose cantMenu is negative,
                            ' which is the slot that just got its menu id, because ids and
                            ' quantities are filled in the same order and sigo4 frees both
                            ' together.
                            If oConsumo.cantMenu1 < 0 Then
                                oConsumo.cantMenu1 = txtDato.Text
                                error_input = 1
                            Else
                                If oConsumo.cantMenu2 < 0 Then
                                    oConsumo.cantMenu2 = txtDato.Text
                                    error_input = 2
                                Else
                                    If oConsumo.cantMenu3 < 0 Then
                                        oConsumo.cantMenu3 = txtDato.Text
                                        error_input = 3
                                    Else
                                        If oConsumo.cantMenu4 < 0 Then
                                            oConsumo.cantMenu4 = txtDato.Text
                                            error_input = 4
                                        Else
                                            If oConsumo.cantMenu5 < 0 Then
                                                oConsumo.cantMenu5 = txtDato.Text
                                                error_input = 5
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            'Control si la persona puede consumir o no este menu
                            If fControlMenuPersona(oMenu, oPersona) = False Then
                                ' The checks run only after the quantity is stored in its slot,
                                ' which is why every rejection from here on has to pass through
                                ' sigo4 to undo it.
                                GoTo sigo1
                            End If

                            'Control si ya ha consumido este menu por este dia
                            If mGeneral.fControlMenuDuplicado(mGeneral.oConsumo) = True OrElse (mGeneral.oParametrosComedor.ControlMenuConsumo AndAlso mGeneral.fControlMenuConsumos(mGeneral.oMenu, oPersona.idPersona, mGeneral.oCNX) = False) OrElse (mGeneral.oParametrosComedor.ControlMenuHorario AndAlso mGeneral.fControlMenuHorario(mGeneral.oMenu) = False) Then
                                ' The duplicate check always runs; the per-day consumption and
                                ' timetable checks only run when ControlMenuConsumo or
                                ' ControlMenuHorario is on, and OrElse skips later calls once one
                                ' fails. sigo then picks its message from oMenu.controlError, so
                                ' the text shown depends on the code those calls left there.
                                GoTo sigo
                            Else
                                ' Only the slot filled in this keystroke gets a line. The line
                                ' total is quantity times the slot's unit price formatted "0.00":
                                ' 2 units at 3.5 show "$ 7.00".
                                If error_input = 1 Then
                                    lvConsumo.Items().Add(oConsumo.cantMenu1 & "         -  " & oMenu.descripcion & "  $ " & Format((oConsumo.cantMenu1 * oConsumo.precioMenu1), "0.00"))
                                End If

                                If error_input = 2 Then
                                    lvConsumo.Items().Add(oConsumo.cantMenu2 & "         -  " & oMenu.descripcion & "  $ " & Format((oConsumo.cantMenu2 * oConsumo.precioMenu2), "0.00"))
                                End If
                                If error_input = 3 Then
                                    lvConsumo.Items().Add(oConsumo.cantMenu3 & "         -  " & oMenu.descripcion & "  $ " & Format((oConsumo.cantMenu3 * oConsumo.precioMenu3), "0.00"))
                                End If
                                If error_input = 4 Then
                                    lvConsumo.Items().Add(oConsumo.cantMenu4 & "         -  " & oMenu.descripcion & "  $ " & Format((oConsumo.cantMenu4 * oConsumo.precioMenu4), "0.00"))
                                End If
                                If error_input = 5 Then
                                    lvConsumo.Items().Add(oConsumo.cantMenu5 & "         -  " & oMenu.descripcion & "  $ " & Format((oConsumo.cantMenu5 * oConsumo.precioMenu5), "0.00"))
                                End If

                                'control cantidad max de items
                                If mGeneral.oParametrosComedor.ControlConsumoMenu = True Then
                                    ' With ControlConsumoMenu on, a false result sets error_input
                                    ' to 6. The item just added stays in the order and on screen;
                                    ' only further items are blocked, and the prompt moves to
                                    ' llegoMaximoItems.
                                    If fControlConsumoMenus(oPersona, error_input) = False Then
                                        error_input = 6
                                    End If

                                End If

                                ' Filling the fifth slot ends input: txtDato is hidden, so Enter
                                ' has no text to act on and only + (close and print) or - (cancel)
                                ' do anything.
                                If error_input = 5 Then
                                    lblDato.Text = llegoMaximo
                                    lblHelp.Text = "(+) cierra e imprime pedido  (-) cancela"
                                    txtDato.Text = ""
                                    txtDato.Visible = False
                                    Exit Sub
                                ElseIf error_input = 6 Then
                                    lblDato.Text = llegoMaximoItems
                                    lblHelp.Text = "(+) cierra e imprime pedido  (-) cancela"
                                    txtDato.Text = ""
                                    txtDato.Visible = False
                                    Exit Sub
                                End If


                                ' Slots 1 to 4 ask whether to add another item. txtDato is hidden
                                ' and cleared, so the next Enter reaches the pedirContinuar branch
                                ' further down.
                                If error_input < 5 Then
                                    lblDato.Text = pedirContinuar
                                    lblHelp.Text = "(ENTER) SI: continua   (+) NO: cierra pedido   (-) Cancela"
                                    txtDato.Text = ""
                                    txtDato.Visible = False
                                    Exit Sub
                                End If

                            End If

                        Else
                            GoTo sigo2
                        End If


                    End If


                End If


            Else
                'El usuario no ha presionado las teclas +  o -  para comnezar el ciclo solo has aproximado la tarjeta.
                If txtTarjeta.Visible = True Then
                    'Revisar si es un numero
                    If IsNumeric(txtTarjeta.Text) = True Then
                        ' A numeric card number is looked up with -1 as the id, and the id found
                        ' is passed to pGenerarConsumo, which treats a non-positive id as an
                        ' unknown person.
                        oPersona = mGeneral.fBuscarPersona(-1, txtTarjeta.Text, mGeneral.oCNX)
                        Me.pGenerarConsumo(mGeneral.oPersona.idPersona)
                        Exit Sub
                    Else
                        ' A non-numeric or empty card box shows an error and restarts
                        ' identification. Pressing Enter on an empty box, as the help text "ENTER
                        ' vuelve a HUELLA" suggests, takes this path; for fingerprint devices
                        ' pIniciarInteraccionUsuario then hides txtTarjeta, returning to the
                        ' reader.
                        lblDato.Text = "Error tarjeta !!!"
                        mGeneral.oSistemaCFG.Estado = estPERSONA
                        lblHelp.Visible = False
                        ' Repeated Refresh calls hold the message on screen for a moment before
                        ' the prompt is replaced; the length of the pause depends on the machine.
                        For nI = 0 To 1000
                            lblDato.Refresh()
                        Next
                        pIniciarInteraccionUsuario()
                        Exit Sub
                    End If
                Else
                    ' Enter at pedirContinuar means yes: the menu prompt and txtDato come back for
                    ' the next slot.
                    If mGeneral.oSistemaCFG.Estado = estCONSUMO And ((lblDato.Text = pedirContinuar)) Then
                        lblDato.Text = pedirMenu
                        lblHelp.Text = "(ENTER) confirma   (-) cancela pedido"
                        txtDato.Text = ""
                        txtDato.Visible = True
                        txtDato.Select()
                        Exit Sub
                    End If
                End If

            End If


        Else
            ' + at pedirContinuar, llegoMaximo or llegoMaximoItems closes the order; at the menu
            ' or quantity prompt it is ignored. The total from CalcularTotal is shown on both this
            ' form and FormCarta.
            If mGeneral.oSistemaCFG.Estado = estCONSUMO And e.KeyCode = Keys.Add Then

                If lblDato.Text = pedirContinuar Or lblDato.Text = llegoMaximo Or lblDato.Text = llegoMaximoItems Then
                    txtDato.Text = ""
                    txtDato.Visible = False
                    lblHelp.Visible = False
                    lvConsumo.Items().Add("-----------------------------------------------------")
                    mGeneral.oConsumo.CalcularTotal()
                    lvConsumo.Items().Add("Total                                      $ " & Format(oConsumo.totalConsumo, "000.00"))
                    FormCarta.lvConsumoFormCarta.Items.Add("Total del consumo: $ " & Format(oConsumo.totalConsumo, "000.00"))
                    ' With InicioCierre above zero, the total is split between the diner's ticket
                    ' balance and cash. A balance of 100 and a total of 60 give 60 on ticket, 0 in
                    ' cash and 40 left. A balance of 50 and a total of 80 give 50 on ticket, 30 in
                    ' cash and 0 left. A balance of 0 or less puts the whole total in cash.
                    If mGeneral.oParametrosComedor.InicioCierre > 0 Then
                        'CUANDO ESTA HABILITADO EL INICIO DE CIERRE IMPRIME DIFERENTE TICKET CON SALDOS EN EFECTIVO Y DEMAS
                        ' si tiene saldo
                        lvConsumo.Items().Add("")
                        If oPersona.saldo > 0 And (oConsumo.totalConsumo - oPersona.saldo) <= 0 Then ' NO HAY HUBO PAGO EN EFECTIVO
                            oConsumo.pTicket = oConsumo.totalConsumo 'y el saldo del ticket
                            oConsumo.pEfectivo = 0
                            oConsumo.pSaldo = oPersona.saldo - oConsumo.totalConsumo

                        Else
                            If oPersona.saldo > 0 And (oConsumo.totalConsumo - oPersona.saldo) > 0 Then
                                oConsumo.pTicket = oPersona.saldo
                                oConsumo.pEfectivo = oConsumo.totalConsumo - oPersona.saldo
                                oConsumo.pSaldo = 0
                            Else
                                oConsumo.pTicket = 0
                                oConsumo.pEfectivo = oConsumo.totalConsumo
                                oConsumo.pSaldo = 0
                            End If
                        End If


                        lvConsumo.Items().Add("$$ en ticket                            $ " & Format(oConsumo.pTicket, "000.00"))
                        ' FormCarta gets the raw numbers, while lvConsumo uses "000.00", so 7.5
                        ' shows as "007.50" in one list and "7.5" in the other.
                        FormCarta.lvConsumoFormCarta.Items.Add("$$ en ticket: $ " & oConsumo.pTicket)
                        lvConsumo.Items().Add("$$ en efectivo                        $ " & Format(oConsumo.pEfectivo, "000.00"))
                        FormCarta.lvConsumoFormCarta.Items.Add("$$ en efectivo: $ " & oConsumo.pEfectivo)
                        lvConsumo.Items().Add("----------------------------------------------------")
                        lvConsumo.Items().Add("Saldo ticket:                         $ " & Format(oConsumo.pSaldo, "000.00"))
                        FormCarta.lvConsumoFormCarta.Items.Add("Saldo ticket: $ " & oConsumo.pSaldo)

                    End If


                    lvConsumo.Refresh()

                    ' A positive result from fGrabarConsumo prints the ticket. A zero or negative
                    ' result prints only in local mode (bLeerLocal). Otherwise no ticket is
                    ' printed and only Estado is reset below, without a call to
                    ' pIniciarInteraccionUsuario.
                    If mGeneral.fGrabarConsumo(mGeneral.oConsumo, mGeneral.oCNX) <= 0 Then
                        If mGeneral.bLeerLocal = True Then
                            Me.pImprimirTicket()
                        End If
                    Else
                        Me.pImprimirTicket()
                    End If
                    ' Adds the diner and the menu of the last item entered (oMenu) to
                    ' lvUltimosConsumos, whether or not a ticket was printed.
                    mGeneral.pAgregarUltimoConsumo(lvUltimosConsumos, oPersona.Apynom, oMenu.descripcion, True)
                    mGeneral.oSistemaCFG.Estado = estPERSONA

                    Exit Sub
                End If

            Else
                If mGeneral.oSistemaCFG.Estado = estCONSUMO And e.KeyCode = Keys.Subtract Then

                    ' - cancels at any prompt of an order in progress; pCancelarConsumo also sets
                    ' Estado, and the line after it sets Estado again.
                    Me.pCancelarConsumo()
                    mGeneral.oSistemaCFG.Estado = estPERSONA
                    Exit Sub
                Else
                    'si es el estado inicial de operacion, es decir esperando GO + o comienzo de items -
                    If mGeneral.oSistemaCFG.Estado = estPERSONA And e.KeyCode = Keys.Add Then

                        ' + while waiting for a diner opens card entry: txtTarjeta is shown and
                        ' focused, so the next Enter goes to the card lookup above. The two help
                        ' texts differ only in padding for the two form widths.
                        lblDato.Text = "Aproxime la tarjeta al lector"
                        lblTarea.Text = ""
                        If mGeneral.oSistemaCFG.UltimosConsumos = "S" Then
                            lblHelp.Text = "ENTER vuelve a HUELLA        .......           ."
                        Else
                            lblHelp.Text = "ENTER vuelve a HUELLA        .......           .................."
                        End If
                        txtTarjeta.Visible = True
                        txtTarjeta.Text = ""
                        txtTarjeta.Select()

                        Exit Sub

                    Else
                        If mGeneral.oSistemaCFG.Estado = estPERSONA And e.KeyCode = Keys.Subtract Then
                        End If
                    End If
                End If
            End If
        End If
        '-----------------------------------------------------------------
        ' CONTROL ERRORES DE INPUT
        '------------------------------------------------------------------
        Exit Sub

' sigo reports a bad menu code or a failed menu check. A non-numeric code or a negative idMenu
' shows "Menu Incorrecto!!!". Otherwise the text depends on oMenu.controlError matching one of the
' three error constants, and the matching message is also listed in lvConsumo. When none matches,
' the prompt text stays as it was until the pause below ends.
sigo:
        If IsNumeric(txtDato.Text) = False Then
            lblDato.Text = "Menu Incorrecto!!!"
        Else
            If oMenu.idMenu < 0 Then
                lblDato.Text = "Menu Incorrecto!!!"
            Else
                If oMenu.controlError = errMenuConsumo Then
                    lblDato.Text = errMenuConsumo
                    lvConsumo.Items().Add(errMenuConsumo)
                Else
                    If oMenu.controlError = errMenuHorario Then
                        lblDato.Text = errMenuHorario
                        lvConsumo.Items().Add(errMenuHorario)
                    Else
                        If oMenu.controlError = errMenuDuplicado Then
                            lblDato.Text = errMenuDuplicado
                            lvConsumo.Items().Add(errMenuDuplicado)
                        End If
                    End If
                End If
            End If
        End If


        ' error_input holds the slot that just received a quantity. The failed item is removed by
        ' resetting both its id and quantity to -1, which marks the slot free for the next item.
        ' Coming from code entry, error_input is -1 and nothing is reset. sigo1 (menu not allowed
        ' for the diner) frees its slot here too.
sigo4:
        If error_input = 1 Then
            oConsumo.idMenu1 = -1
            oConsumo.cantMenu1 = -1
        Else
            If error_input = 2 Then
                oConsumo.idMenu2 = -1
                oConsumo.cantMenu2 = -1
            Else
                If error_input = 3 Then
                    oConsumo.idMenu3 = -1
                    oConsumo.cantMenu3 = -1
                Else
                    If error_input = 4 Then
                        oConsumo.idMenu4 = -1
                        oConsumo.cantMenu4 = -1
                    Else
                        If error_input = 5 Then
                            oConsumo.idMenu5 = -1
                            oConsumo.cantMenu5 = -1
                        End If
                    End If
                End If
            End If
        End If

        ' After the pause, the menu prompt comes back with an empty, focused txtDato, whichever
        ' slot was freed above.
        For nI = 0 To 1200
            lblDato.Refresh()
        Next
        lblDato.Text = pedirMenu
        txtDato.Text = ""
        txtDato.Visible = True
        txtDato.Select()
        Exit Sub

sigo1:
        lblDato.Text = "Menu NO permitido"
        GoTo sigo4

' sigo2 handles a rejected quantity. It frees no slot, so the menu id stored for this item stays,
' and the next quantity typed goes into the same slot.
sigo2:
        If IsNumeric(txtDato.Text) = False Then
            lblDato.Text = "Cantidad incorrecta."
        Else
            lblDato.Text = "Cantidad no permitida."
        End If

        For nI = 0 To 1200
            lblDato.Refresh()
        Next
        ' Restoring pedirCantidad keeps the dialogue in the quantity step; oMenu still holds the
        ' chosen menu for the limit check.
        lblDato.Text = pedirCantidad
        txtDato.Text = ""
        txtDato.Visible = True
        txtDato.Select()
        Exit Sub

sigo3:

    End Sub


    ''' <summary>
    ''' Startup order matters: info.cfg is read first, so oSistemaCFG holds the settings before
    ''' pConectarBD and pBuscarReloj run. If the terminal record is not found, the form stays idle
    ''' and Timer1 keeps retrying through BuscarRELOJ. Otherwise the parameters, layout,
    ''' synchronisation, menu list and identification prompt follow in that order.
    ''' </summary>
    Private Sub formPrincipal_Load(sender As Object, e As System.EventArgs) Handles Me.Load


        Me.lblProducto.Text = "ComedorPC v. " & My.Application.Info.Version.ToString


        btnFoco.Focus()
        ' KeyPreview lets formPrincipal_KeyDown see Enter, + and - even while a text box has
        ' focus.
        Me.KeyPreview = True
        mGeneral.bOperar = True

        pInicializarAplicacion()
        lblDato.Text = "Conectando a la base de datos ..."
        Call mGeneral.pConectarBD()
        Me.lblHora.Text = Now.ToString

        ' BuscarRELOJ is cleared before the lookup and set again only if the lookup fails; Timer1
        ' reads this flag to decide whether to search.
        mGeneral.oSistemaCFG.BuscarRELOJ = False
        Call mGeneral.pBuscarReloj()

        ' A negative IdReloj means no terminal record. bOperar set to False keeps
        ' pIniciarInteraccionUsuario from arming the reader or the card prompt.
        If mGeneral.oSistemaCFG.IdReloj < 0 Then
            lblDato.Text = "No se  pudo ubicar al comedor, verifique."
            mGeneral.oSistemaCFG.BuscarRELOJ = True
            mGeneral.bOperar = False
        Else
            formFondo.lblComedor.Text = "Comedor: " & mGeneral.oSistemaCFG.Reloj
            lblDato.Text = "Cargando parametros de comedor ..."
            lblDato.Refresh()
            mGeneral.oParametrosComedor = mGeneral.fLeerParametrosComedor(mGeneral.oCNX, True)
            ' UltimosConsumos "S" widens the form to make room for lvUltimosConsumos and shifts
            ' every prompt control to match; any other value uses the narrow layout.
            If mGeneral.oSistemaCFG.UltimosConsumos = "S" Then
                Me.Width = 1165 'pantalla de 1280 / 1024
                Me.Location = New Point(200, 120)
                lblHora.Location = New Point(139, 17)
                lblDato.Location = New Point(181, 65)
                lblHelp.Location = New Point(200, 121)
                txtDato.Location = New Point(655, 68)
                txtTarjeta.Location = New Point(500, 121)
                lblTarea.Location = New Point(150, 49)
            Else
                Me.Width = 860 '1024x768
                Me.Location = New Point(300, 120)
                lblHora.Location = New Point(39, 17)
                lblDato.Location = New Point(81, 65)
                lblHelp.Location = New Point(140, 121)
                txtDato.Location = New Point(555, 68)
                txtTarjeta.Location = New Point(400, 121)
                lblTarea.Location = New Point(36, 49)
            End If

            ' maximizarListas "S" makes all list panels taller and opens FormCarta, the second
            ' window that mirrors the menu list and the order.
            If mGeneral.oSistemaCFG.maximizarListas = "S" Then
                Me.Height = 704
                Me.panelInfo.Height = 495
                Me.panelCarta.Height = 495
                Me.lvCarta.Height = 485
                Me.Panel1.Height = 495
                Me.lvConsumo.Height = 485
                Me.Panel2.Height = 495
                Me.lvUltimosConsumos.Height = 485
                FormCarta.Show()
            Else
                Me.Height = 519

                Me.panelInfo.Height = 312
                Me.panelCarta.Height = 312
                Me.lvCarta.Height = 302
                Me.Panel1.Height = 312
                Me.lvConsumo.Height = 302
                Me.Panel2.Height = 312
                Me.lvUltimosConsumos.Height = 302
            End If


            'Cargar el consumo del dia del reloj
            If mGeneral.oSistemaCFG.BDConectada = True Then
                lblDato.Text = "Sincronizando datos locales con BD ctral."
                lblDato.Refresh()
                fSincronizarDatos(mGeneral.oCNX)
            Else
                lblDato.Text = "Problema de conexion con la base de datos"
                Timer2.Enabled = True
            End If

            ' The menu list is loaded here and again inside pIniciarInteraccionUsuario. In normal
            ' mode, with no diner identified yet, only the headers appear, because rows are added
            ' only for a known person.
            Call pCargarCarta()

            Call pIniciarInteraccionUsuario()

        End If
        ' Runs in both branches, so the status labels show whatever oParametrosComedor holds, even
        ' when the terminal was not found and the parameters were not read.
        Call pMostrarParametros()
        Exit Sub

    End Sub


    ''' <summary>
    ''' Resets the terminal to wait for a diner: clears the current person, reloads the menu list,
    ''' arms the fingerprint reader or shows the card box, and sets Estado to estPERSONA. Does
    ''' nothing while bOperar is False. It is the common end of cancel, print, card error and
    ''' automatic orders.
    ''' </summary>
    Public Sub pIniciarInteraccionUsuario()
        'GRUPO DE TAREAS PARA INICIAR  LA LECTURA DE LA MASTER O LA TARJETA
        Try
            If bOperar = True Then
                pEscribirLog("Listo para operar. Esperando interaccion con comensal")

                ' A person id of -1 makes pCargarCarta list no priced menus, so nothing of the
                ' last diner stays visible.
                oPersona.idPersona = -1
                pCargarCarta()
                If oSistemaCFG.Dispositivo = dUru9 Or oSistemaCFG.Dispositivo = dUru10 Then
                    lblDato.Text = "Inicializando lector de huellas... "

                    'PARA LECTOR URU

                    ' The engine is started once; its result picks the message.
                    Dim error_ini_uru As Integer = fInicializarURU(disURU)
                    ' Each of the three failure codes handled clears bOperar, so later calls to
                    ' this routine do nothing until bOperar is set again. A code other than the
                    ' four handled leaves the initialising message on screen.
                    If error_ini_uru = eOK Then
                        lblDato.Text = "Coloque el dedo en el lector"
                        lblTarea.Text = ""
                        lblHelp.Text = " (+) Cambia a tarjeta"
                        lblHelp.Visible = True
                        txtTarjeta.Visible = False
                    Else

                        If error_ini_uru = eUruDriver Then
                            lblDato.Text = "No se puede inicializar el driver del lector de huellas."
                            bOperar = False
                        Else
                            If error_ini_uru = eUruNoConectado Then
                                lblDato.Text = "No esta conectado el lector de huellas"
                                bOperar = False
                            Else
                                If error_ini_uru = eUruOtro Then
                                    lblDato.Text = "No se puede inicializar el disp. URU. Verifique"
                                    bOperar = False
                                End If
                            End If
                        End If
                    End If

                Else
                    ' Card devices: the card box is shown, emptied and focused, so the number
                    ' typed there reaches the KeyDown handler on Enter.
                    lblDato.Text = "Aproxime la tarjeta al lector"
                    lblTarea.Text = ""

                    txtTarjeta.Visible = True
                    txtTarjeta.Text = ""
                    txtTarjeta.Select()

                End If
                ' Set in both branches, including after a reader failure, so keys and captures are
                ' handled as waiting for a diner.
                oSistemaCFG.Estado = estPERSONA
                Exit Sub

            End If
        Catch ex As Exception
            ' Any exception raised above is reported in a dialog and leaves Estado unchanged.
            MessageBox.Show("Error al inicializar interaccion con el usuario. Posible problema Driver de URU no instalado", "verifique.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub
   
    ''' <summary>
    ''' info.cfg is read by position, one setting per line in the order written below; the key
    ''' before '=' is ignored. A missing or empty line, or one without '=', takes the default (InStr
    ''' of a Nothing string is 0). A value containing '=' keeps only the part before the next '='.
    ''' </summary>
    Public Sub pInicializarAplicacion()

        Dim strmW As StreamWriter
        Dim reader As StreamReader
        Dim strAux As String
        Dim archivo As String
        Dim parrafo() As String

        lblBDLocal.Text = ""
        archivo = My.Application.Info.DirectoryPath & "\" & "info.cfg"
        ' On first run the file is created with default values, one per line, in exactly the order
        ' the reads below expect; a new setting has to go at the same position in both places.
        If File.Exists(archivo) = False Then
            strmW = New StreamWriter(archivo)
            strmW.WriteLine("serverCC=localhost")
            strmW.WriteLine("motorCC=PostgreSQL")
            strmW.WriteLine("userCC=sysdba")
            strmW.WriteLine("passCC=masterkey")
            strmW.WriteLine("bdCC=cronos")
            strmW.WriteLine("Reloj=Comedor")
            strmW.WriteLine("Dispositivo=Tarjeta")
            strmW.WriteLine("imprimirPrecio=S")
            strmW.WriteLine("imprimirTicket=S")
            strmW.WriteLine("UltimosConsumos=N")
            strmW.WriteLine("maximizarListas=N")
            strmW.Close()
        End If
        ' Each block reads the next line, substitutes a default when the line has no "=", and
        ' keeps the text after the first "=". A line such as "Reloj=" passes the check and yields
        ' an empty value instead of the default.
        reader = New StreamReader(archivo)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "serverCC=localhost"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.serverCC = parrafo(1)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "motorCC=PostgreSQL"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.motorCC = parrafo(1)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "userCC=sysdba"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.userCC = parrafo(1)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "passCC=masterkey"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.passCC = parrafo(1)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "bdCC=cronos"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.bdCC = parrafo(1)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "Reloj=Comedor"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.Reloj = parrafo(1)

        '------------
        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "Dispositivo=Tarjeta"
        parrafo = Split(strAux, "=")
        ' Dispositivo is compared with dUru9 and dUru10 to choose between fingerprint and card
        ' identification; any other value means card entry.
        mGeneral.oSistemaCFG.Dispositivo = parrafo(1)

        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "ImprimirPrecio=S"
        parrafo = Split(strAux, "=")
        ' ImprimirPrecio, ImprimirTicket, UltimosConsumos and maximizarListas are compared with
        ' "S" in this form, so any other text, including lowercase "s", counts as off.
        mGeneral.oSistemaCFG.ImprimirPrecio = parrafo(1)

        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "ImprimirTicket=S"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.ImprimirTicket = parrafo(1)

        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "UltimosConsumos=N"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.UltimosConsumos = parrafo(1)

        strAux = reader.ReadLine()
        If InStr(strAux, "=") = 0 Then strAux = "maximizarListas=N"
        parrafo = Split(strAux, "=")
        mGeneral.oSistemaCFG.maximizarListas = parrafo(1)


        reader.Close()

    End Sub

    ''' <summary>
    ''' Opens the settings dialog modally; on return, focus goes back to btnFoco, and Activated
    ''' refreshes the status labels.
    ''' </summary>
    Private Sub lblCFG_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblCFG.LinkClicked
        formCFG.ShowDialog()
        btnFoco.Focus()
    End Sub

    Private Sub panelInfo_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles panelInfo.Paint

    End Sub

    ''' <summary>
    ''' Runs two retry jobs: finding this terminal's record while BuscarRELOJ is set, then starting
    ''' the fingerprint engine while BuscarURU is set. Each tick ends by rereading
    ''' oParametrosComedor and redrawing the status labels, so parameter changes reach the screen
    ''' while the form is running.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        'buscar el reloj
        If mGeneral.oSistemaCFG.BuscarRELOJ = True Then
            pEscribirLog("Identificando comedor")
            Call mGeneral.pBuscarReloj()
            ' Only a positive IdReloj ends the search; otherwise the warning stays and the next
            ' tick tries again.
            If mGeneral.oSistemaCFG.IdReloj > 0 Then
                mGeneral.oSistemaCFG.BuscarRELOJ = False
                ' Only a fingerprint terminal has an engine to start; a card terminal has none.
                mGeneral.oSistemaCFG.BuscarURU = (oSistemaCFG.Dispositivo = dUru9 Or oSistemaCFG.Dispositivo = dUru10)
            Else
                lblDato.Text = "No se encuenta la terminal. Verifique ..."
            End If
        End If


        If oSistemaCFG.BuscarURU = True Then
            lblDato.Text = "Inicializando lector de huellas ... "
            Dim error_ini_motor As Integer


            ' InitEngine returning 0 counts as success; 1 and 2 get specific messages and anything
            ' else a generic one. Every failure ends the engine and keeps BuscarURU set, so the
            ' next tick retries.
            error_ini_motor = disURU.InitEngine()
            If error_ini_motor = 0 Then
                'se conecto el lector de hiellas

                oSistemaCFG.BuscarURU = False
                lblDato.Text = "Cargando huellas a memoria ...."
                ' fpcHandle is the in-memory template store that disURU_OnCapture searches when
                ' identifying a finger, so it must be loaded before captures are handled.
                fpcHandle = fCargarBufferHuellas(disURU)

                ' The engine version follows the configured device: "9" for dUru9 and "10" for
                ' dUru10.
                If oSistemaCFG.Dispositivo = dUru9 Then disURU.FPEngineVersion = "9"
                If oSistemaCFG.Dispositivo = dUru10 Then disURU.FPEngineVersion = "10"
                lblDato.Text = "Coloque el dedo en el lector"
                lblTarea.Text = ""

            Else

                If error_ini_motor = 1 Then
                    lblDato.Text = "Problemas con driver del lector de huellas"
                    disURU.EndEngine()
                    oSistemaCFG.BuscarURU = True
                Else
                    If error_ini_motor = 2 Then
                        lblDato.Text = "lector de huellas NO conectado"
                        disURU.EndEngine()
                        oSistemaCFG.BuscarURU = True
                    Else
                        lblDato.Text = "Problema desconocido con el lector de huellass"
                        disURU.EndEngine()
                        oSistemaCFG.BuscarURU = True
                    End If
                End If

            End If
        End If

        oParametrosComedor = fLeerParametrosComedor(oCNX, False)
        Call pMostrarParametros()

    End Sub


    ''' <summary>
    ''' Shows each parameter flag as a green "Activo" or "SI", or a red "Inactivo" or "NO". An
    ''' InicioCierre above zero shows its value, so 5 gives "S - Dia inicio 5"; zero or less gives
    ''' "N".
    ''' </summary>
    Public Sub pMostrarParametros()
        If oParametrosComedor.EmisionAutomaticaTicket = True Then
            Me.lblAutomatico.Text = "Activo"
            Me.lblAutomatico.ForeColor = Color.Green
        Else
            Me.lblAutomatico.Text = "Inactivo"
            Me.lblAutomatico.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlMenuConsumo = True Then
            Me.lblMenuConsumo.Text = "Activo"
            Me.lblMenuConsumo.ForeColor = Color.Green
        Else
            Me.lblMenuConsumo.Text = "Inactivo"
            Me.lblMenuConsumo.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlMenuHorario = True Then
            Me.lblMenuHorario.Text = "Activo"
            Me.lblMenuHorario.ForeColor = Color.Green
        Else
            Me.lblMenuHorario.Text = "Inactivo"
            Me.lblMenuHorario.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlPersonaConsumo = True Then
            Me.lblPersonaConsumo.Text = "Activo"
            Me.lblPersonaConsumo.ForeColor = Color.Green
        Else
            Me.lblPersonaConsumo.Text = "Inactivo"
            Me.lblPersonaConsumo.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlPersonaHorario = True Then
            Me.lblPersonaHorario.Text = "Activo"
            Me.lblPersonaHorario.ForeColor = Color.Green
        Else
            Me.lblPersonaHorario.Text = "Inactivo"
            Me.lblPersonaHorario.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlPersonaInhibicion = True Then
            Me.lblInhibicion.Text = "Activo"
            Me.lblInhibicion.ForeColor = Color.Green
        Else
            Me.lblInhibicion.Text = "Inactivo"
            Me.lblInhibicion.ForeColor = Color.Red
        End If

        ' These two flags come from info.cfg rather than from the comedor parameters, and only the
        ' exact value "S" shows as SI.
        If mGeneral.oSistemaCFG.ImprimirTicket = "S" Then
            Me.lblImprimirTicket.Text = "SI"
            Me.lblImprimirTicket.ForeColor = Color.Green
        Else
            Me.lblImprimirTicket.Text = "NO"
            Me.lblImprimirTicket.ForeColor = Color.Red
        End If

        If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then
            Me.lblImprimirPrecio.Text = "SI"
            Me.lblImprimirPrecio.ForeColor = Color.Green
        Else
            Me.lblImprimirPrecio.Text = "NO"
            Me.lblImprimirPrecio.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlConsumoMenu = True Then
            Me.lblItmTicket.Text = "SI"
            Me.lblItmTicket.ForeColor = Color.Green
        Else
            Me.lblItmTicket.Text = "NO"
            Me.lblItmTicket.ForeColor = Color.Red
        End If

        If oParametrosComedor.ControlPresente = True Then
            Me.lblPresente.Text = "Activo"
            Me.lblPresente.ForeColor = Color.Green
        Else
            Me.lblPresente.Text = "Inactivo"
            Me.lblPresente.ForeColor = Color.Red
        End If


        If oParametrosComedor.InicioCierre > 0 Then
            LblInicioCierre.Text = "S - Dia inicio " & oParametrosComedor.InicioCierre
            LblInicioCierre.ForeColor = Color.Green
        Else
            LblInicioCierre.Text = "N"
            LblInicioCierre.ForeColor = Color.Red
        End If


    End Sub


    ''' <summary>
    ''' Closes the form directly, whatever state an order is in.
    ''' </summary>
    Private Sub lblSalir_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSalir.LinkClicked

        Me.Close()

    End Sub




    ' ########################
#Region "TAREAS"
    ' ########################

    '=================================================
    Public Sub pGenerarConsumo(id As Long)
        '=================================================
        'MUESTRA POR INTERFASE LAS ACCIONES DE GESTION DEL CONSUMO 
        Dim nI As Integer


        ' Takes an identified diner to an order. It shows the person and checks that they may eat
        ' at this terminal now. It then either records the scheduled automatic menu at once or
        ' opens the menu prompt for the KeyDown handler. Each failed check writes MotivoNoConsumo,
        ' shows the reason, pauses and returns to waiting.
        pEscribirLog("Empieza la gestion del consumo")

        ' Both order lists are cleared, so the previous diner's lines disappear.
        lvConsumo.Items.Clear()
        FormCarta.lvConsumoFormCarta.Items.Clear()


        ' cargo la persona
        If id > 0 Then
            ' For a known id, the menu list is rebuilt with this diner's prices and allowed menus;
            ' the caller (the card lookup or disURU_OnCapture) must already have loaded oPersona.
            Me.pCargarCarta()
        Else
            oPersona.idPersona = -1
        End If


        ' An unknown person leaves Estado as it was and restores the identification prompt
        ' directly rather than through pIniciarInteraccionUsuario.
        If oPersona.idPersona <= 0 Then
            lvConsumo.Items().Add("No encontro la persona")

            For nI = 0 To 1200
                lblDato.Text = "No se encontro la persona"
                lblDato.Refresh()

            Next

            If oSistemaCFG.Dispositivo = dUru9 Or oSistemaCFG.Dispositivo = dUru10 Then
                lblDato.Text = "Coloque el dedo en el lector "
                lblHelp.Text = " (+) Cambia a tarjeta"
                lblHelp.Visible = True

                lblTarea.Text = ""
                txtTarjeta.Text = ""
                txtTarjeta.Visible = False
            Else

                lblDato.Text = "Aproxime la tarjeta"
                lblTarea.Text = ""
                txtTarjeta.Text = ""
                txtTarjeta.Visible = True
                txtTarjeta.Select()

            End If

            Exit Sub
        End If

        ' From here on, KeyDown treats Enter, + and - as order keys.
        oSistemaCFG.Estado = estCONSUMO
        ' The balance appears in the greeting only when InicioCierre is on, matching the ticket
        ' split used at close.
        If oParametrosComedor.InicioCierre > 0 Then
            lblTarea.Text = "Bienvenido " & oPersona.Apynom & ". Saldo Actual: $ " & oPersona.saldo
            FormCarta.lblSaldo.Text = "$ " & oPersona.saldo
        Else
            lblTarea.Text = "Bienvenido " & oPersona.Apynom
        End If
        FormCarta.lblPersona.Text = oPersona.Apynom & ". Legajo: " & oPersona.Legajo
        lblTarea.Refresh()
        lvConsumo.Items().Add(oPersona.Apynom)

        FormCarta.lvConsumoFormCarta.Items.Add(oPersona.Apynom)

        lvConsumo.Items().Add("Fecha hora: " & Now.ToString)
        FormCarta.lvConsumoFormCarta.Items.Add("Fecha hora: " & Now.ToString)
        lvConsumo.Items().Add("Saldo ticket: $ " & oPersona.saldo)
        FormCarta.lvConsumoFormCarta.Items.Add("Saldo ticket: $ " & oPersona.saldo)
        lvConsumo.Items().Add("")
        
        lvConsumo.Items.Add("Cantidad - Item descripcion - Precio")
        lvConsumo.Items.Add("----------------------------------------------------")


        lvConsumo.Refresh()

        ' bOperar is reused here as the running verdict of the checks below: each failed check
        ' sets it False, and later checks run only while it is True. It is set back to True at the
        ' end, because pIniciarInteraccionUsuario works only while it is True.
        bOperar = False

        '-------------------------------------------------------------
        ' CONTROL PERSONA RELOJ
        '-----------------------------------------------------------
        'Control persond tiene permiso para consumir en este comedor
        If oPersona.Relojes.Count > 0 Then
            ' The diner is allowed only if this terminal's IdReloj appears in oPersona.Relojes; an
            ' empty list means not allowed here.
            For nI = 0 To oPersona.Relojes.Count - 1
                If oSistemaCFG.IdReloj = oPersona.Relojes.Item(nI) Then
                    bOperar = True
                End If
            Next
        End If

        If bOperar = False Then ' no esta habilitado en este reloj
            oConsumo.MotivoNoConsumo = "No esta habilitado en este comedor"
            lvConsumo.Items.Add("No esta habilitado en este comedor")
            FormCarta.lvConsumoFormCarta.Items.Add("No esta habilitado en este comedor")
            lblDato.Text = "No esta habilitado en este comedor"
            For nI = 0 To 4000
                lblDato.Refresh()

            Next
        Else
            ' Presence is checked per person (control_presente "S"), not through the
            ' ControlPresente parameter shown on screen.
            If oPersona.control_presente = "S" AndAlso oPersona.presente = False Then
                ' si esta activo el control de presente y no esta presente, 
                '    entonces no puede consumir
                bOperar = False
                oConsumo.MotivoNoConsumo = "No esta presente en Control de Accesos"
                lvConsumo.Items.Add("No esta presente en Control de Accesos")
                FormCarta.lvConsumoFormCarta.Items.Add("No esta presente en Control de Accesos")
                lblDato.Text = "No esta presente en Control de Accesos"
                For nI = 0 To 4000
                    lblDato.Refresh()
                Next
            End If

        End If


        '-------------------------------------------------------------
        ' PERSONA SE INHIBE DE CONSUMIR POR x tiempo despues de haber consumido
        '-----------------------------------------------------------
        If bOperar = True Then 'se permite el consumo todavia
            If mGeneral.oParametrosComedor.ControlPersonaInhibicion = True Then
                ' Inhibition window: with a last consumption at 12:00 and a TiempoInhibicion of
                ' 30, a diner arriving at 12:10 is blocked until 12:30; at 12:30 or later the
                ' check passes.
                If (oPersona.UltimoConsumo.AddMinutes(oPersona.TiempoInhibicion)) > Now Then
                    oConsumo.MotivoNoConsumo = "Esta inhibido para consumir hasta " & (oPersona.UltimoConsumo.AddMinutes(oPersona.TiempoInhibicion))
                    lvConsumo.Items.Add("Esta inhibido para consumir hasta ")
                    FormCarta.lvConsumoFormCarta.Items.Add("Esta inhibido para consumir hasta ")
                    lvConsumo.Items.Add(oPersona.UltimoConsumo.AddMinutes(oPersona.TiempoInhibicion))
                    FormCarta.lvConsumoFormCarta.Items.Add(oPersona.UltimoConsumo.AddMinutes(oPersona.TiempoInhibicion))
                    ' Only the first 16 characters of the date's text form are shown; what they
                    ' contain depends on the culture's date format.
                    lblDato.Text = "Inhibido hasta " & Strings.Mid(oPersona.UltimoConsumo.AddMinutes(oPersona.TiempoInhibicion), 1, 16)
                    bOperar = False
                    For nI = 0 To 1200
                        lblDato.Refresh()
                    Next
                End If
            End If
        End If


        '-------------------------------------------------------------
        ' PERSONA SUPERA LA CANTIDAD PERMITIDA DE CONSUMOS
        '-----------------------------------------------------------
        If bOperar = True AndAlso oParametrosComedor.ControlPersonaConsumo = True Then 'se permite el consumo todavia
            ' This visit counts as one more: with a ConsumosPorDia of 2 and a Consumidos of 2, 3 >
            ' 2 blocks the order; with a Consumidos of 1 the order is allowed.
            If oPersona.Consumidos + 1 > oPersona.ConsumosPorDia Then
                bOperar = False
                oConsumo.MotivoNoConsumo = "Ha superado los consumos por dia permitidos"
                lvConsumo.Items.Add("Ha superado los consumos por dia permitidos")
                FormCarta.lvConsumoFormCarta.Items.Add("Ha superado los consumos por dia permitidos")
                
                lblDato.Text = "Supero consumos permitidos "
                For nI = 0 To 1200
                    lblDato.Refresh()
                Next
            End If
        End If


        If bOperar = True Then
            ' Inicializar runs only for diners who passed the checks; the order is then tied to
            ' the person and the current time.
            oConsumo.Inicializar()

            oConsumo.idPersona = oPersona.idPersona
            oConsumo.ApyNom = oPersona.Apynom
            oConsumo.fecha = Now


            '----------------------------------------------------------------
            'BUSCA MENU AUTOMATICO
            '---------------------------------------------------------------
            If oParametrosComedor.EmisionAutomaticaTicket = True Then
                ' oConsumo is replaced by the object fBuscarConsumoAutomatico returns. A positive
                ' idMenu1 means an automatic menu applies now, and that menu's price and
                ' description are filled into slot 1.
                oConsumo = fBuscarConsumoAutomatico(oCNX)
                If oConsumo.idMenu1 > 0 Then
                    oMenu = fBuscarMenuID(oConsumo.idMenu1, oCNX)
                    lblDato.Text = "Menu Automatico: " & oMenu.descripcion
                    For nI = 0 To 1200
                        lblDato.Refresh()
                    Next
                    oConsumo.precioMenu1 = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                    oConsumo.codMenu1 = mGeneral.oMenu.descripcion

                    lvConsumo.Items().Add("Consumo Automatico: ")
                    ' The quantity is formatted "00" here, so 1 unit of a 4.5 menu shows "01 - ...
                    ' $ 4.50".
                    lvConsumo.Items().Add(Format((oConsumo.cantMenu1), "00") & " - " & oMenu.descripcion & "  $ " & Format((oConsumo.cantMenu1 * oConsumo.precioMenu1), "0.00"))
                    lvConsumo.Refresh()

                    ' These checks do not stop one another: each one that fails overwrites
                    ' MotivoNoConsumo, and only an empty motive at the end lets the consumption be
                    ' saved.
                    If fControlMenuPersona(oMenu, oPersona) = False Then
                        oConsumo.MotivoNoConsumo = "Menu no permitido"
                        lblDato.Text = oConsumo.MotivoNoConsumo
                        lvConsumo.Items().Add("Menu no permitido")
                        For nI = 0 To 1200
                            lblDato.Refresh()
                        Next
                    End If


                    If mGeneral.oParametrosComedor.ControlMenuConsumo = True And mGeneral.fControlMenuConsumos(oMenu, oPersona.idPersona, mGeneral.oCNX) = False Then
                        oConsumo.MotivoNoConsumo = "Ya no puede consumir este menu por hoy"
                        lblDato.Text = oConsumo.MotivoNoConsumo
                        lvConsumo.Items.Add("Ya no puede cosumir este menu por hoy")
                        FormCarta.lvConsumoFormCarta.Items.Add("Ya no puede cosumir este menu por hoy")

                        For nI = 0 To 1200
                            lblDato.Refresh()
                        Next
                    End If

                    '---------------------------------------------------------------------------------------------------
                    ' menu excluyente,  para este reloj y esta persona en esta fecha
                    '---------------------------------------------------------------------------------------------------
                    If oConsumo.menuExcluyente > 0 And mGeneral.fControlMenuExcluyente(oConsumo.menuExcluyente, oConsumo.idPersona, oCNX) = True Then
                        ' Reached when this automatic menu names an exclusive menu (menuExcluyente
                        ' above zero) and fControlMenuExcluyente reports it already consumed. And
                        ' evaluates both sides, so the lookup runs even when menuExcluyente is 0.
                        oConsumo.MotivoNoConsumo = "Ya consumio un menu excluyente."
                        lblDato.Text = oConsumo.MotivoNoConsumo
                        lvConsumo.Items.Add("Ya consumio un menu excluyente")
                        FormCarta.lvConsumoFormCarta.Items.Add("Ya consumio un menu excluyente")
                        For nI = 0 To 1200
                            lblDato.Refresh()
                        Next
                    End If


                    ' An empty MotivoNoConsumo means every check passed; the order is stamped with
                    ' the current time and saved.
                    If oConsumo.MotivoNoConsumo = "" Then
                        oConsumo.fecha = Now
                        Dim error_inserta As Integer
                        error_inserta = mGeneral.fGrabarConsumo(oConsumo, oCNX)
                        ' A positive result, or exactly -999, leads to totalling, showing the
                        ' payment split and printing. Other results skip printing, but the entry
                        ' in lvUltimosConsumos is still added below.
                        If error_inserta > 0 Or error_inserta = -999 Then
                            'acutualizo saldos
                            'teoricamente deberia sumar popr que consume en efectivo , pero el saldo no ha sido descontado
                            ' tambien muestra el saldo actualizado en el consumo
                            oConsumo.CalcularTotal()
                            If mGeneral.oParametrosComedor.InicioCierre > 0 Then
                                lvConsumo.Items().Add("")
                                ' Same split as the manual close: a balance of 100 and a total of
                                ' 60 give 60 on ticket and 40 left; a balance of 50 and a total of
                                ' 80 give 50 on ticket and 30 in cash. The lines here are built
                                ' directly from the balance and the total.
                                If oPersona.saldo > 0 And (oConsumo.totalConsumo - oPersona.saldo) <= 0 Then ' NO HAY HUBO PAGO EN EFECTIVO
                                    oConsumo.pEfectivo = 0
                                    oConsumo.pTicket = oConsumo.totalConsumo
                                    oConsumo.pSaldo = oPersona.saldo - oConsumo.totalConsumo
                                    lvConsumo.Items().Add("$$ en ticket                            $ " & Format(oConsumo.totalConsumo, "00.00"))
                                    lvConsumo.Items().Add("$$ en efectivo                        $ 000.00")
                                    lvConsumo.Items().Add("----------------------------------------------------")
                                    lvConsumo.Items().Add("Saldo ticket:                         $ " & Format(oPersona.saldo - oConsumo.totalConsumo, "000.00"))
                                Else
                                    If oPersona.saldo > 0 And (oConsumo.totalConsumo - oPersona.saldo) > 0 Then  'SI HUBO PAGO EN EFECTIVO
                                        oConsumo.pEfectivo = oConsumo.totalConsumo - oPersona.saldo
                                        oConsumo.pTicket = oPersona.saldo
                                        lvConsumo.Items().Add("$$ en ticket                            $ " & Format(oPersona.saldo, "00.00"))
                                        lvConsumo.Items().Add("$$ en efectivo                        $ " & Format((oConsumo.totalConsumo - oPersona.saldo), "000.00"))
                                        lvConsumo.Items().Add("----------------------------------------------------")
                                        lvConsumo.Items().Add("Saldo ticket:                         $ 000.00")

                                    Else
                                        oConsumo.pEfectivo = oConsumo.totalConsumo
                                        oConsumo.pTicket = 0
                                        lvConsumo.Items().Add("$$ en ticket                            $ 000.00")
                                        lvConsumo.Items().Add("$$ en efectivo                        $ " & Format(oConsumo.totalConsumo, "000.00")) 'muestro la cantidad en efectivo
                                        lvConsumo.Items().Add("----------------------------------------------------")
                                        lvConsumo.Items().Add("Saldo ticket:                         $ 000.00")

                                    End If
                                End If
                            End If


                            Call pImprimirTicket()
                        End If
                        'muestro si ya consumio
                        Call mGeneral.pAgregarUltimoConsumo(lvUltimosConsumos, oPersona.Apynom, oMenu.descripcion, True)

                    End If
                    ' Every automatic path ends back in waiting for a diner; when a ticket was
                    ' printed, pImprimirTicket has already restarted interaction once before this
                    ' call.
                    oSistemaCFG.Estado = estPERSONA

                    Call pIniciarInteraccionUsuario()
                Else
                    ' No automatic menu in the current schedule: the diner is told, and the
                    ' terminal returns to waiting without saving anything.
                    lblDato.Text = "No hay menu Automatico en este horario "
                    lvConsumo.Items().Add("No hay menu Automatico en este horario")
                    lvConsumo.Refresh()

                    For nI = 0 To 1200
                        lblDato.Refresh()
                    Next
                    Call pIniciarInteraccionUsuario()
                End If


            Else
                '--------------------------------------------------------------------------
                ' CONSUMO NORMAL NO AUTOMATICO
                '-------------------------------------------------------------------------
                txtDato.Visible = True
                ' Normal mode: the menu prompt opens with an empty, focused txtDato and the card
                ' box hidden; from here the KeyDown handler takes over.
                lblHelp.Visible = True
                lblHelp.Text = "(ENTER) Confirma   (-) Cancela pedido"
                txtDato.Text = ""
                txtDato.Select()
                lblDato.Text = pedirMenu
                lblDato.Refresh()

                txtTarjeta.Visible = False

            End If
        Else
            ' A diner who failed a check gets the identification prompt again, and Estado goes
            ' back to estPERSONA; the reason stays listed in lvConsumo until the next diner.
            If oSistemaCFG.Dispositivo = dUru9 Or oSistemaCFG.Dispositivo = dUru10 Then
                lblDato.Text = "Coloque el dedo en el lector "
                lblTarea.Text = ""
            Else

                lblDato.Text = "Aproxime la tarjeta"
                lblTarea.Text = ""
                txtTarjeta.Text = ""
                txtTarjeta.Select()

            End If
            oSistemaCFG.Estado = estPERSONA

        End If


        bOperar = True


    End Sub


    ''' <summary>
    ''' Cancelling only resets the screen and the state; oConsumo keeps its slots until
    ''' pGenerarConsumo calls Inicializar for the next diner. The list shows "Consumo cancelado"
    ''' during the pause and is then cleared.
    ''' </summary>
    Public Sub pCancelarConsumo()

        ' cancela el consumo de una persona en proceso
        Dim nI As Integer

        oSistemaCFG.Estado = estPERSONA
        txtDato.Visible = False
        lblHelp.Visible = False
        lvConsumo.Items().Add("Consumo cancelado")
        lvConsumo.Refresh()
        lblDato.Text = "Cancelando consumo..."
        For nI = 0 To 1200
            lblDato.Refresh()
        Next
        lvConsumo.Items.Clear()

        Call pIniciarInteraccionUsuario()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Prints the current oConsumo when ImprimirTicket is "S", then pauses and returns the terminal
    ''' to waiting. Print runs synchronously, raising print_PrintPage before it returns, and
    ''' StandardPrintController prints without a progress dialog. No printer is chosen, so the
    ''' document goes to the default printer.
    ''' </summary>
    Public Sub pImprimirTicket()
        ' imprime el consumo

        Dim nI As Integer
        ' Estado is set to estPERSONA here as well, so any caller that prints leaves ordering mode
        ' even if it does not reset Estado itself.
        oSistemaCFG.Estado = estPERSONA

        lblHelp.Visible = False

        If oSistemaCFG.ImprimirTicket = "S" Then


            lvConsumo.Items().Add("Imprimiendo ticket ... ")

            lvConsumo.Refresh()

            lblDato.Text = "Imprimiendo ticket ... "

            Dim print As New PrintDocument()
            AddHandler print.PrintPage, AddressOf print_PrintPage
            print.PrintController = New StandardPrintController()
            print.Print()

        Else
            lvConsumo.Items().Add("No se imprime ticket por configuracion")
            lvConsumo.Refresh()

            lblDato.Text = "No se imprime ticket por configuracion"

        End If

        For nI = 0 To 1200
            lblDato.Refresh()
        Next

        pIniciarInteraccionUsuario()
    End Sub

    ''' <summary>
    ''' Draws the ticket top to bottom by moving pT down after each line and setting pL for each
    ''' column: quantity at 15, description at 60 and price at 205. Slot 1 is always printed; slots
    ''' 2 to 5 only when their idMenu is positive. Prices and totals are drawn only when
    ''' ImprimirPrecio is "S".
    ''' </summary>
    Private Sub print_PrintPage(sender As Object, e As PrintPageEventArgs)

        Dim myfont As Font = New Font("System", 16, FontStyle.Regular)

        ' Any exception while drawing ends the page with whatever was drawn so far; the exception
        ' is not reported.
        Try
            Dim pL As Single = 10  'margen izq
            Dim pT As Single = 10  ' margen superior

            e.Graphics.DrawString("" & Chr(34) & " X " & Chr(34) & "", myfont, Brushes.Black, pL, pT)

            pL = pL + 50
            pT = pT + 8
            myfont = New Font("System", 9, FontStyle.Regular)
            e.Graphics.DrawString("Documento no valido como factura", myfont, Brushes.Black, pL, pT)

            pL = 10
            pT = pT + 30

            myfont = New Font("System", 12, FontStyle.Bold)
            e.Graphics.DrawString("         TICKET CONSUMO", myfont, Brushes.Black, pL, pT)

            pT = pT + 8
            e.Graphics.DrawString("-------------------------------------------", myfont, Brushes.Black, pL, pT)
            pT = pT + 15
            myfont = New Font("System", 9, FontStyle.Regular)
            e.Graphics.DrawString("Fecha: " & Now.ToString, myfont, Brushes.Black, pL, pT)

            pT = pT + 15
            myfont = New Font("System", 12, FontStyle.Regular)
            e.Graphics.DrawString(oConsumo.ApyNom, myfont, Brushes.Black, pL, pT)

            pT = pT + 35
            myfont = New Font("System", 9, FontStyle.Regular)
            e.Graphics.DrawString("Cant.  -  Item descripcion            -  Precio", myfont, Brushes.Black, pL, pT)


            pT = pT + 8
            myfont = New Font("System", 12, FontStyle.Regular)
            e.Graphics.DrawString("--------------------------------------------", myfont, Brushes.Black, pL, pT)

            pT = pT + 15
            pL = 15
            myfont = New Font("System", 9, FontStyle.Regular)

            e.Graphics.DrawString(Format(mGeneral.oConsumo.cantMenu1, "000"), myfont, Brushes.Black, pL, pT)

            pL = 60
            e.Graphics.DrawString(mGeneral.oConsumo.codMenu1, myfont, Brushes.Black, pL, pT)

            pL = 205
            ' The price printed on each line is the slot's unit price, not quantity times price;
            ' the TOTAL line carries totalConsumo.
            If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(mGeneral.oConsumo.precioMenu1, "000.00"), myfont, Brushes.Black, pL, pT)

            If mGeneral.oConsumo.idMenu2 > 0 Then
                pT = pT + 15
                pL = 15
                e.Graphics.DrawString(Format(mGeneral.oConsumo.cantMenu2, "000"), myfont, Brushes.Black, pL, pT)

                pL = 60
                e.Graphics.DrawString(mGeneral.oConsumo.codMenu2, myfont, Brushes.Black, pL, pT)

                pL = 205
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(mGeneral.oConsumo.precioMenu2, "000.00"), myfont, Brushes.Black, pL, pT)
            End If

            If mGeneral.oConsumo.idMenu3 > 0 Then
                pT = pT + 15
                pL = 15
                e.Graphics.DrawString(Format(mGeneral.oConsumo.cantMenu3, "000"), myfont, Brushes.Black, pL, pT)

                pL = 60
                e.Graphics.DrawString(mGeneral.oConsumo.codMenu3, myfont, Brushes.Black, pL, pT)

                pL = 205
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(mGeneral.oConsumo.precioMenu3, "000.00"), myfont, Brushes.Black, pL, pT)
            End If

            If mGeneral.oConsumo.idMenu4 > 0 Then
                pT = pT + 15
                pL = 15
                e.Graphics.DrawString(Format(mGeneral.oConsumo.cantMenu4, "000"), myfont, Brushes.Black, pL, pT)

                pL = 60
                e.Graphics.DrawString(mGeneral.oConsumo.codMenu4, myfont, Brushes.Black, pL, pT)

                pL = 205
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(mGeneral.oConsumo.precioMenu4, "000.00"), myfont, Brushes.Black, pL, pT)
            End If


            If mGeneral.oConsumo.idMenu5 > 0 Then
                pT = pT + 15
                pL = 15
                e.Graphics.DrawString(Format(mGeneral.oConsumo.cantMenu5, "000"), myfont, Brushes.Black, pL, pT)

                pL = 60
                e.Graphics.DrawString(mGeneral.oConsumo.codMenu5, myfont, Brushes.Black, pL, pT)

                pL = 205
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(mGeneral.oConsumo.precioMenu5, "000.00"), myfont, Brushes.Black, pL, pT)
            End If

            pT = pT + 20
            pL = 10
            myfont = New Font("System", 12, FontStyle.Regular)


            e.Graphics.DrawString("---------------------------------------------", myfont, Brushes.Black, pL, pT)

            pT = pT + 15
            e.Graphics.DrawString("TOTAL                        ", myfont, Brushes.Black, pL, pT)
            pL = 195

            If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(oConsumo.totalConsumo, "000.00"), myfont, Brushes.Black, pL, pT)

            'TICKET CON POSIBLE SALDO
            If mGeneral.oParametrosComedor.InicioCierre > 0 Then
                pT = pT + 20
                pL = 10
                e.Graphics.DrawString("$$ en ticket                        ", myfont, Brushes.Black, pL, pT)
                pL = 195
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(oConsumo.pTicket, "000.00"), myfont, Brushes.Black, pL, pT)
                pT = pT + 20
                pL = 10
                myfont = New Font("System", 12, FontStyle.Regular)
                e.Graphics.DrawString("---------------------------------------------", myfont, Brushes.Black, pL, pT)
                pT = pT + 15
                e.Graphics.DrawString("$$ efectivo                        ", myfont, Brushes.Black, pL, pT)
                pL = 195
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then
                    ' The cash amount is recomputed from the total and the balance rather than
                    ' read from pEfectivo: a total of 80 with a balance of 50 prints 030.00, and a
                    ' total of 60 with a balance of 100 prints 000.00.
                    If oConsumo.totalConsumo - oPersona.saldo <= 0 Then
                        e.Graphics.DrawString("000.00", myfont, Brushes.Black, pL, pT)
                    Else
                        e.Graphics.DrawString(Format(oConsumo.totalConsumo - oPersona.saldo, "000.00"), myfont, Brushes.Black, pL, pT)
                    End If
                End If

                pT = pT + 20
                pL = 10
                myfont = New Font("System", 12, FontStyle.Regular)
                e.Graphics.DrawString("", myfont, Brushes.Black, pL, pT)
                pT = pT + 15
                e.Graphics.DrawString("Saldo ticket                        ", myfont, Brushes.Black, pL, pT)
                pL = 195
                If mGeneral.oSistemaCFG.ImprimirPrecio = "S" Then e.Graphics.DrawString(Format(oConsumo.pSaldo, "000.00"), myfont, Brushes.Black, pL, pT)
            End If


            pL = 10
            pT = pT + 40
            myfont = New Font("System", 8, FontStyle.Regular)

            e.Graphics.DrawString("Terminal: " & oSistemaCFG.Reloj, myfont, Brushes.Black, pL, pT)
            pT = pT + 10
            e.Graphics.DrawString("Empresa: " & oSistemaCFG.RazonSocial, myfont, Brushes.Black, pL, pT)
            pT = pT + 10
            e.Graphics.DrawString("Direccion: " & oSistemaCFG.Direccion, myfont, Brushes.Black, pL, pT)
            pT = pT + 10
            e.Graphics.DrawString("CUIT: " & oSistemaCFG.cuit, myfont, Brushes.Black, pL, pT)

            pT = pT + 50
            e.Graphics.DrawString(".", myfont, Brushes.Black, pL, pT)

            ' HasMorePages set to False makes this a single-page ticket.
            e.HasMorePages = False

        Catch ex As Exception

        End Try


    End Sub

    Private Sub print_PrintPage_ADI(sender As Object, e As PrintPageEventArgs)

        Dim myfont As Font = New Font("System", 16, FontStyle.Regular)
        Dim cT As Double = 0

        Dim pL As Single = 10  'margen izq
        Dim pT As Single = 10  ' margen superior

        e.Graphics.DrawString("" & Chr(34) & " X " & Chr(34) & "", myfont, Brushes.Black, pL, pT)

        pL = pL + 50
        pT = pT + 8
        myfont = New Font("System", 9, FontStyle.Regular)
        e.Graphics.DrawString("Documento no valido como factura", myfont, Brushes.Black, pL, pT)

        pL = 10
        pT = pT + 30

        myfont = New Font("System", 12, FontStyle.Bold)
        e.Graphics.DrawString("TICKET CONSUMO", myfont, Brushes.Black, pL, pT)

        pT = pT + 8
        e.Graphics.DrawString("----------------------------", myfont, Brushes.Black, pL, pT)
        pT = pT + 15
        myfont = New Font("System", 9, FontStyle.Regular)
        e.Graphics.DrawString("Fecha: " & Now.ToString, myfont, Brushes.Black, pL, pT)

        pT = pT + 15
        myfont = New Font("System", 12, FontStyle.Regular)
        e.Graphics.DrawString(oConsumo.ApyNom, myfont, Brushes.Black, pL, pT)

        pT = pT + 35
        myfont = New Font("System", 9, FontStyle.Regular)
        e.Graphics.DrawString("Cant.  -  Item descripcion ", myfont, Brushes.Black, pL, pT)


        pT = pT + 8
        myfont = New Font("System", 12, FontStyle.Regular)
        e.Graphics.DrawString("---------------------------------", myfont, Brushes.Black, pL, pT)

        pT = pT + 15
        pL = 15
        myfont = New Font("System", 9, FontStyle.Regular)

        e.Graphics.DrawString(Format(mGeneral.oConsumo.cantMenu1, "000"), myfont, Brushes.Black, pL, pT)

        pL = 60
        e.Graphics.DrawString(mGeneral.oConsumo.codMenu1, myfont, Brushes.Black, pL, pT)

        pL = 205
        e.Graphics.DrawString(Format(0, "000.00"), myfont, Brushes.Black, pL, pT)

        pT = pT + 20
        pL = 10
        myfont = New Font("System", 12, FontStyle.Regular)


        e.Graphics.DrawString("----------------------------", myfont, Brushes.Black, pL, pT)

        pT = pT + 15
        e.Graphics.DrawString("TOTAL                        ", myfont, Brushes.Black, pL, pT)
        pL = 195

        e.Graphics.DrawString(Format(cT, "000.00"), myfont, Brushes.Black, pL, pT)

        pL = 10
        pT = pT + 40
        myfont = New Font("System", 8, FontStyle.Regular)

        e.Graphics.DrawString("Terminal: " & oSistemaCFG.Reloj, myfont, Brushes.Black, pL, pT)
        pT = pT + 40
        e.Graphics.DrawString("Empresa: " & oSistemaCFG.RazonSocial, myfont, Brushes.Black, pL, pT)
        pT = pT + 40
        e.Graphics.DrawString("Direccion: " & oSistemaCFG.Direccion, myfont, Brushes.Black, pL, pT)
        pT = pT + 40
        e.Graphics.DrawString("CUIT: " & oSistemaCFG.cuit, myfont, Brushes.Black, pL, pT)

        pT = pT + 40
        e.Graphics.DrawString(".", myfont, Brushes.Black, pL, pT)

        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Rebuilds the menu lists on both windows. In automatic mode, lvCarta lists the scheduled
    ''' menus for this terminal. Otherwise it lists the menus this diner may order with their prices
    ''' and spreads them over FormCarta's list views. Each source is read from the database unless
    ''' bLeerLocal is set, in which case text files next to the executable are used.
    ''' </summary>
    Public Sub pCargarCarta()
        Dim odr As OleDbDataReader = Nothing
        Dim ocmd As New OleDb.OleDbCommand
        Dim arrMenu() As String
        Dim nM As Integer
        ' precioMenu is an Integer, so prices in the menu list appear as whole numbers.
        Dim precioMenu As Integer
        Dim menu As New mGeneral.cMenu
        Dim nI As Integer

        If oParametrosComedor.EmisionAutomaticaTicket = True Then
            lvCarta.Items().Clear()
            lvCarta.Items.Add("      CONSUMO AUTOMATICO")
            lvCarta.Items.Add("")
            lvCarta.Items.Add("Horario     - Codigo - Descripcion")
            lvCarta.Items.Add("-----------------------------------------------")

            If bLeerLocal = False Then
                mGeneral.pEscribirLog("Cargando carta consumo automatico BD")
                Try
                    ocmd.Connection = oCNX
                    If oCNX.State = ConnectionState.Closed Then
                        oCNX.Open()
                    End If

                    ' The two query texts differ only in the null test, chosen by motorCC: bdSQL
                    ' uses "is null" and other engines use "isnull".
                    If oSistemaCFG.motorCC = bdSQL Then
                        ocmd.CommandText = "select *  from comedor_menu_automatico where id_reloj  = " & oSistemaCFG.IdReloj & " and fecha_baja is null order by hora_desde"
                    Else
                        ocmd.CommandText = "select *  from comedor_menu_automatico where id_reloj  = " & oSistemaCFG.IdReloj & " and fecha_baja isnull order by hora_desde"
                    End If


                    odr = ocmd.ExecuteReader()
                    Do While odr.Read()
                        ' Each scheduled row looks up its menu by id to get the description.
                        menu = mGeneral.fBuscarMenuID(odr("id_menu"), oCNX)
                        lvCarta.Items.Add(odr("hora_desde") & " a " & odr("hora_hasta") & " - " & odr("id_menu") & " - " & menu.descripcion)
                    Loop
                    'FIN CARTA A LA IZQ

                    odr.Close()

                Catch ex As Exception
                    mGeneral.pEscribirLog("Error: " & ex.Message & ". Rutina pCargarCarta")
                    If odr IsNot Nothing Then odr.Close()
                    ' Any database error switches the terminal to local mode: later loads read the
                    ' text files, and KeyDown prints tickets even when saving returns zero or
                    ' less.
                    mGeneral.bLeerLocal = True

                End Try
            Else
                mGeneral.pEscribirLog("Cargando carta consumo automatico LOLCAL")
                Try
                    Dim reader As StreamReader
                    reader = New StreamReader(My.Application.Info.DirectoryPath & "\comedor_menu_automatico.txt")

                    Do While Not reader.EndOfStream
                        ' comedor_menu_automatico.txt has semicolon-separated fields shown in the
                        ' same layout as the database rows: fields 2 and 3 as the time range,
                        ' field 0 as the menu id and field 5 as the description. A line with fewer
                        ' than six fields throws and ends the load with a message box.
                        arrMenu = reader.ReadLine().Split(";"c)
                        lvCarta.Items().Add(arrMenu(2) & " a " & arrMenu(3) & " - " & arrMenu(0) & " - " & arrMenu(5))
                    Loop
                    reader.Close()

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Rutina pCargarCarta", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If


        Else
            lvCarta.Items().Clear()
            lvCarta.Items.Add("Codigo - Descripcion")
            lvCarta.Items.Add("-----------------------------------------------")


            ' FormCarta's three list views get their columns rebuilt on every load, so their
            ' layout is defined only here.
            FormCarta.lvCarta1.Items().Clear()
            FormCarta.lvCarta1.Columns().Clear()
            FormCarta.lvCarta1.Columns().Add("Codigo", 50, HorizontalAlignment.Left)
            FormCarta.lvCarta1.Columns().Add("Descripcion", 150, HorizontalAlignment.Left)
            FormCarta.lvCarta1.Columns().Add(" $$ ", 50, HorizontalAlignment.Left)
            FormCarta.lvCarta1.View = View.Details


            FormCarta.lvCarta2.Items().Clear()
            FormCarta.lvCarta2.Columns().Clear()
            FormCarta.lvCarta2.Columns().Add("Codigo", 50, HorizontalAlignment.Left)
            FormCarta.lvCarta2.Columns().Add("Descripcion", 150, HorizontalAlignment.Left)
            FormCarta.lvCarta2.Columns().Add(" $$ ", 50, HorizontalAlignment.Left)
            FormCarta.lvCarta2.View = View.Details


            FormCarta.lvCarta3.Items().Clear()
            FormCarta.lvCarta3.Columns().Clear()
            FormCarta.lvCarta3.Columns().Add("Codigo", 50, HorizontalAlignment.Left)
            FormCarta.lvCarta3.Columns().Add("Descripcion", 150, HorizontalAlignment.Left)
            FormCarta.lvCarta3.Columns().Add(" $$ ", 50, HorizontalAlignment.Left)
            FormCarta.lvCarta3.View = View.Details


            Dim litem As ListViewItem
            'CARTA DE MENUES

            If bLeerLocal = False Then
                mGeneral.pEscribirLog("Cargando Carta consumo normal BD")
                Try
                    nI = 0

                    ocmd.Connection = oCNX
                    If oCNX.State = ConnectionState.Closed Then
                        oCNX.Open()
                    End If

                    ocmd.CommandText = "select * from menu where fecha_baja is null and id_empresa = " & oSistemaCFG.idEmpresa & " order by codigo"
                    odr = ocmd.ExecuteReader()
                    Do While odr.Read()
                        ' nI counts every row read, including menus not shown to this diner, so
                        ' the FormCarta list an item lands in depends on its position in the
                        ' query: rows 1–24 go to lvCarta1, rows 25–48 to lvCarta2 and row 49
                        ' onward to lvCarta3.
                        nI += 1
                        ' The shared oMenu serves as a scratch value for fBuscarPrecio, so after
                        ' this loop its idMenu holds the last row's id.
                        oMenu.idMenu = CLng(odr("id_menu"))
                        litem = New ListViewItem()


                        ' Rows are added only when a diner is identified; with an idPersona of -1
                        ' the lists keep only their headers.
                        If oPersona.idPersona > 0 Then 'busco el precio del menu de la persona

                            'BLANQUEEADOS !!! cuando persona no identificada no hay precio
                            precioMenu = mGeneral.fBuscarPrecio(oPersona, oMenu, oCNX)
                            litem.Text = odr("codigo")
                            litem.SubItems.Add(odr("Descripcion"))
                            litem.SubItems.Add(precioMenu)


                            ' A diner with a Menus list sees only rows whose id_menu appears in
                            ' that list; an empty list shows every menu.
                            If oPersona.Menus.Count > 0 Then
                                'BLANQUEEADOS !!! CON ESTO FILTRA POR MENU PARA LA PERSONA ECONOMICO/ EJECUTIVO / GERENCIAL
                                For nM = 0 To oPersona.Menus.Count - 1

                                    If odr("id_menu") = oPersona.Menus.Item(nM) Then


                                        lvCarta.Items().Add(odr("codigo") & " - " & odr("Descripcion") & " - $ " & precioMenu)
                                        If nI <= 24 Then FormCarta.lvCarta1.Items.Add(litem)
                                        If nI >= 25 And nI <= 48 Then FormCarta.lvCarta2.Items.Add(litem)
                                        If nI > 48 Then FormCarta.lvCarta3.Items.Add(litem)
                                    End If
                                Next
                            Else
                                lvCarta.Items().Add(odr("codigo") & " - " & odr("Descripcion") & " - $ " & precioMenu)
                                If nI <= 24 Then FormCarta.lvCarta1.Items.Add(litem)
                                If nI >= 25 And nI <= 48 Then FormCarta.lvCarta2.Items.Add(litem)
                                If nI > 48 Then FormCarta.lvCarta3.Items.Add(litem)

                            End If
                        End If

                    Loop
                    'FIN CARTA A LA IZQ

                    odr.Close()

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Rutina pCargarCarta", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If odr IsNot Nothing Then odr.Close()
                    ' Unlike the automatic branch, this branch reports the error in a dialog
                    ' before switching to local mode.
                    bLeerLocal = True

                End Try
            Else
                mGeneral.pEscribirLog("Cargando carta consumo normal LOCAL")
                Try

                    Dim readerMenu As StreamReader
                    readerMenu = New StreamReader(My.Application.Info.DirectoryPath & "\Menu.txt")

                    nI = 0
                    Do While Not readerMenu.EndOfStream
                        nI += 1
                        arrMenu = readerMenu.ReadLine().Split(";"c)

                        oMenu.idMenu = CLng(arrMenu(0))
                        oMenu.Codigo = arrMenu(1)
                        oMenu.descripcion = arrMenu(2)
                        litem = New ListViewItem()


                        If oPersona.idPersona > 0 Then
                            precioMenu = fBuscarPrecio(oPersona, oMenu, mGeneral.oCNX)

                            litem.Text = oMenu.Codigo
                            litem.SubItems.Add(oMenu.descripcion)
                            litem.SubItems.Add(precioMenu)

                            If oPersona.Menus.Count > 0 Then
                                For nM = 0 To oPersona.Menus.Count - 1

                                    ' Field 0 is compared as text read from the file against each
                                    ' entry of oPersona.Menus.
                                    If oPersona.Menus.Item(nM) = arrMenu(0) Then
                                        lvCarta.Items().Add(arrMenu(1) & " - " + arrMenu(2) & " - $ " & precioMenu)
                                        If nI <= 24 Then FormCarta.lvCarta1.Items.Add(litem)
                                        If nI > 24 Then FormCarta.lvCarta2.Items.Add(litem)
                                    End If
                                Next
                            Else

                                lvCarta.Items().Add(arrMenu(1) & " - " + arrMenu(2) & " - $ " & precioMenu)
                                If nI <= 24 Then FormCarta.lvCarta1.Items.Add(litem)
                                If nI > 24 Then FormCarta.lvCarta2.Items.Add(litem)

                            End If

                        End If

                    Loop
                    readerMenu.Close()

                Catch ex As Exception
                    ' A missing or malformed file is reported in a dialog; the lists keep whatever
                    ' was added before the error, and bLeerLocal stays set.
                    MessageBox.Show(ex.Message, "Rutina pCargarCarta", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

        End If
    End Sub


#End Region


    ''' <summary>
    ''' Reconnection retry, enabled by Load when the database is unreachable. It waits while an
    ''' order is in progress. Once bLeerLocal is False after pConectarBD, it rereads the parameters,
    ''' marks Estado as estSINCRONIZANDO during fSincronizarDatos, restarts the identification
    ''' prompt (which sets estPERSONA) and disables itself.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick

        If mGeneral.oSistemaCFG.Estado <> estCONSUMO Then ' no esta cargando el consumo de una persona
            If mGeneral.oSistemaCFG.BDConectada = False Then
                Call mGeneral.pConectarBD()
                If mGeneral.bLeerLocal = False Then
                    oParametrosComedor = fLeerParametrosComedor(oCNX, True)
                    mGeneral.oSistemaCFG.Estado = estSINCRONIZANDO
                    fSincronizarDatos(mGeneral.oCNX)
                    Call pMostrarParametros()
                    Call Me.pIniciarInteraccionUsuario()
                    Timer2.Enabled = False
                End If
            Else
                mGeneral.pEscribirLog("No ejectua RECONEXION BD por que la base esta conectada")
            End If
        Else
            mGeneral.pEscribirLog("No ejecuta RECONEXION A BD por que esta en modo CONSUMO")
        End If


    End Sub

    Private Sub Timer3_Tick(sender As System.Object, e As System.EventArgs) Handles Timer3.Tick
        ' Esta tareas muestra la hora funciones que se ejecutan cada un (1) segundo
        Me.lblHora.Text = Now.ToString
        ' FormCarta shows the same clock with a prefix, so both windows stay in step.
        FormCarta.lblFecha.Text = "Fecha, hora: " & Now.ToString

    End Sub

    ''' <summary>
    ''' A finger on the sensor swaps the idle picture (lblImage0) for the capture area (lblImage).
    ''' </summary>
    Private Sub disURU_OnFingerTouching(sender As Object, e As EventArgs) Handles disURU.OnFingerTouching
        lblImage.Visible = True
        lblImage0.Visible = False
    End Sub

    Private Sub disURU_OnFingerLeaving(sender As Object, e As EventArgs) Handles disURU.OnFingerLeaving
        ' Calling DoEvents in a loop keeps the captured image visible for a moment while the form
        ' keeps handling messages; the idle picture then returns.
        For x As Integer = 0 To 150000
            My.Application.DoEvents()
        Next

        lblImage.Visible = False
        lblImage0.Visible = True
    End Sub

    ''' <summary>
    ''' Handles a finished capture, and a capture the engine marks as unclear only shows a warning.
    ''' While waiting for a diner (estPERSONA), the template is matched against the in-memory store
    ''' that Timer1 loaded into fpcHandle; captures during an order are ignored.
    ''' </summary>
    Private Sub disURU_OnCapture(sender As Object, e As AxZKFPEngXControl.IZKFPEngXEvents_OnCaptureEvent) Handles disURU.OnCapture
        ' oSistemaCFG.estado = 1   vaiable usada en FORMURU

        Dim template As String = ""

        If e.actionResult = False Then 'retorna FALSE cuando la foto NO es clara
            MessageBox.Show("imagen defectuosa?", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim id_identify As Integer

        'identifica la huelll si  Estado = 1. los casos de consumo o carga de huella los resuelve FormURU

        If oSistemaCFG.Estado = estPERSONA Then

            'Identifica  la persona. template1 o template 2 son interconvertibles

            Dim idPersona As Long = -1

            template = disURU.GetTemplateAsString()

            lbltemplate1.Text = template

            Try
                ' Identification returns a number whose last digit is dropped before use, so 1234
                ' becomes 123; that trimmed value is the person id passed to fBuscarPersona and
                ' pGenerarConsumo.
                idPersona = disURU.IdentificationFromStrInFPCacheDB(fpcHandle, template, 40, id_identify)

                idPersona = Mid(idPersona.ToString, 1, idPersona.ToString.Length - 1)

                oPersona = fBuscarPersona(idPersona, -1, oCNX)
                pGenerarConsumo(idPersona)

            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". Rutina disURU_OnCapture")
                ' Any exception, including a result too short to trim into a number, resets
                ' idPersona to -1, so the identification prompt is restored below.
                idPersona = -1
            End Try

            ' A successful identification leaves the prompt to pGenerarConsumo, which handles
            ' unknown persons itself.
            If idPersona < 0 Then pIniciarInteraccionUsuario()
        End If
        Exit Sub

    End Sub

    Private Sub disURU_OnImageReceived(sender As Object, e As AxZKFPEngXControl.IZKFPEngXEvents_OnImageReceivedEvent) Handles disURU.OnImageReceived
        Dim oGrafico As Graphics = Me.lblImage.CreateGraphics()
        Dim hdc As Long = oGrafico.GetHdc()

        ' Draws the received image into lblImage through a device context, releases it (a Graphics
        ' whose hdc is still taken cannot be finalized), then re-arms the reader for the next finger.
        ' The hdc is passed whole: on a 64-bit runtime it does not fit in 32 bits.
        disURU.PrintImageEllipseAt(hdc, 1, 1, 168, 210, Color.White.ToKnownColor)
        oGrafico.ReleaseHdc()
        oGrafico.Dispose()
        disURU.BeginCapture()

    End Sub


    ' #######################
    Private Sub lblHora_Click(sender As System.Object, e As System.EventArgs) Handles lblHora.Click

    End Sub

    Private Sub lblTarea_Click(sender As System.Object, e As System.EventArgs)

    End Sub
End Class
