''' <summary>
''' La ventana de la carta (maximizarListas), el reloj, la bitacora diaria y la salida.
''' </summary>
<Collection("Kiosco")>
Public Class PruebasPantallas

    <Fact>
    Public Sub pMaximizarListasMuestraLaCarta()
        pPreparar("UPDATE parametro_comedor SET dia_inicio_cierre = 1;")
        ' The setting is written to the configuration and only takes effect after pReiniciar; the
        ' Finally writes N back and restarts so later tests get the usual screen.
        Kiosco.pEscribirCfg("Tarjeta", "S")
        Try
            pReiniciar()
            Assert.True(fEnUI(Function() fCarta.Visible AndAlso fPrincipal.Height = 704))
            pTarjeta("12345")
            pEnUI(Sub()
                      ' Each row is compared as the texts of its subitems joined by spaces.
                      Assert.Equal({"10 Milanesa 300", "20 Ensalada 150", "30 Flan 80"},
                                   fCarta.lvCarta1.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(o) o.Text))))
                      Assert.Equal("Gomez, Juan. Legajo: L1", fCarta.lblPersona.Text)
                      Assert.Equal("$ 1000", fCarta.lblSaldo.Text)
                  End Sub)
            pIngresar("10", "1")
            pTecla(Keys.Add)
            pEnUI(Sub()
                      ' Lines starting with Fecha, Saldo or "$$ en efectivo" are filtered out, so
                      ' only the name, total and ticket lines are compared.
                      Assert.Equal({"Gomez, Juan", "Total del consumo: $ 300.00", "$$ en ticket: $ 300"},
                                   fCarta.lvConsumoFormCarta.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).Where(Function(s) Not s.StartsWith("Fecha") AndAlso Not s.StartsWith("Saldo") AndAlso Not s.StartsWith("$$ en efectivo")))
                  End Sub)
        Finally
            Kiosco.pEscribirCfg("Tarjeta", "N")
            pReiniciar()
            ' The card window is hidden again so later tests don't start with it on screen.
            pEnUI(Sub() fCarta.Hide())
        End Try
    End Sub

    <Fact>
    Public Sub pRelojBitacoraYSalir()
        pPreparar("")
        ' The tick updates the clock; it must read within the last 5 seconds, and the card window
        ' repeats the same text in its date label.
        pEvento(Function() fPrincipal, "Timer3_Tick", EventArgs.Empty)
        pEnUI(Sub()
                  Assert.InRange(CDate(fPrincipal.lblHora.Text), Now.AddSeconds(-5), Now)
                  Assert.Equal("Fecha, hora: " & fPrincipal.lblHora.Text, fCarta.lblFecha.Text)
              End Sub)
        ' The log name uses Year, Month and Day without zero padding, so 7 March 2026 gives
        ' Log-comedor-2026.3.7.txt.
        Assert.Contains("Listo para operar", IO.File.ReadAllText(IO.Path.Combine(Kiosco.sDirectorio,
                        "Log-comedor-" & Now.Year & "." & Now.Month & "." & Now.Day & ".txt")))

        ' La salida, arrancando FormFondo como el programa, en su propio hilo, con sus propias
        ' instancias de My.Forms, abre formPrincipal como dialogo; "Salir" cierra los dos.
        Dim fPrincipalDelHilo As formPrincipal = Nothing
        ' Windows Forms needs a single-threaded apartment, so the thread is set to STA before it
        ' starts.
        Dim oHilo As New Threading.Thread(
            Sub()
                ' The timer checks every 500 ms until the dialog is visible and asking for the
                ' card, then stops itself so "Salir" is clicked only once.
                Dim oSalir As New Timer With {.Interval = 500}
                AddHandler oSalir.Tick, Sub()
                                            fPrincipalDelHilo = Global.ComedorVirtual.My.MyProject.Forms.formPrincipal
                                            If fPrincipalDelHilo.Visible AndAlso fPrincipalDelHilo.lblDato.Text = "Aproxime la tarjeta al lector" Then
                                                oSalir.Stop()
                                                ' The private handler is called through reflection
                                                ' with the form as sender and Nothing as the event
                                                ' arguments.
                                                GetType(formPrincipal).GetMethod("lblSalir_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fPrincipalDelHilo, {fPrincipalDelHilo, Nothing})
                                            End If
                                        End Sub
                oSalir.Start()
                Try
                    ' Application.Run blocks until FormFondo closes, and an
                    ' ObjectDisposedException from it is caught so the thread ends normally.
                    Application.Run(Global.ComedorVirtual.My.MyProject.Forms.FormFondo)
                Catch ex As ObjectDisposedException
                End Try
            End Sub)
        oHilo.SetApartmentState(Threading.ApartmentState.STA)
        oHilo.Start()
        ' If the windows aren't closed within 60 seconds, Join returns False and the test fails.
        Assert.True(oHilo.Join(60000))
        Assert.False(fPrincipalDelHilo.Visible)
    End Sub
End Class
