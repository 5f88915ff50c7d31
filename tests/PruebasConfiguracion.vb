''' <summary>
''' El dialogo Configurar (formCFG), por sus propios manejadores.
''' </summary>
<Collection("Kiosco")>
Public Class PruebasConfiguracion

    ''' <summary>
    ''' Default instance of formCFG; used only inside pEnUI or pEvento so it is the one on the UI
    ''' thread.
    ''' </summary>
    Private Shared ReadOnly Property fCFG As formCFG
        Get
            Return Global.ComedorVirtual.My.MyProject.Forms.formCFG
        End Get
    End Property

    <Fact>
    Public Sub pGrabaYCierraConOtroReloj()
        pPreparar("")
        Try
            pEnUI(Sub()
                      fCFG.Show()
                      ' The list shows two clocks; Molinete, the third clock in sDatosBase, is not
                      ' offered.
                      Assert.Equal({"Comedor", "Comedor Planta 2"}, fCFG.cbReloj.Items.Cast(Of Object).Select(Function(o) CStr(o)))
                      fCFG.cbReloj.Text = "Comedor Planta 2"
                      fCFG.chkConsumos.Checked = True
                  End Sub)
            pEvento(Function() fCFG, "btnGrabar_Click", EventArgs.Empty)
            Assert.Equal(1165, fEnUI(Function() fPrincipal.Width))
            Dim aCfg() As String = IO.File.ReadAllLines(IO.Path.Combine(Kiosco.sDirectorio, "info.cfg"))
            ' Indices follow the layout of pEscribirCfg: 5 Reloj, 6 Dispositivo, 9
            ' UltimosConsumos.
            Assert.Equal({"Reloj=Comedor Planta 2", "Dispositivo=Tarjeta", "UltimosConsumos=S"}, {aCfg(5), aCfg(6), aCfg(9)})

            pEvento(Function() fCFG, "btnCerrar_Click", EventArgs.Empty)
            pEnUI(Sub()
                      Assert.False(fCFG.Visible)
                      Assert.Equal("Conectado", fPrincipal.lblEstadoBD.Text)
                      Assert.Equal("Aproxime la tarjeta al lector", fPrincipal.lblDato.Text)
                  End Sub)

            ' After reloading, the kiosk runs as clock 2; Gomez is linked only to clock 1 in
            ' rel_persona_reloj, so his card is refused.
            pReiniciar()
            Assert.Equal({"2", "Comedor Planta 2", "S"}, fEnUI(Function() {CStr(oSistemaCFG.IdReloj), oSistemaCFG.Reloj, oSistemaCFG.UltimosConsumos}))
            oMensajes.Clear()
            pTarjeta("12345")
            Assert.Contains("No esta habilitado en este comedor", oMensajes)
        Finally
            ' Restores info.cfg and reloads it so later tests in the shared collection run as
            ' clock Comedor again.
            Kiosco.pEscribirCfg("Tarjeta", "N")
            pReiniciar()
        End Try
    End Sub

    <Fact>
    Public Sub pProbarConClaveErradaNoCambiaLosRelojes()
        pPreparar("")
        Try
            pEnUI(Sub()
                      fCFG.Show()
                      ' Passes through another value so that setting sBase is a change of text
                      ' even if the box already held it.
                      fCFG.txtBD.Text = "otra"
                      fCFG.txtBD.Text = Kiosco.sBase
                      fCFG.txtClave.Text = "clave_errada"
                  End Sub)
            pEvento(Function() fCFG, "btnProbar_Click", EventArgs.Empty)
            Assert.Contains(oCajas, Function(s) s.StartsWith("Error de conexion: "))
            ' The failed connection test leaves the two clocks loaded before it in cbReloj.
            Assert.Equal(2, fEnUI(Function() fCFG.cbReloj.Items.Count))
        Finally
            pEnUI(Sub()
                      fCFG.Close()
                      ' Reconnects the program's shared connection so later tests run against
                      ' sBase.
                      pConectarBD()
                  End Sub)
        End Try
    End Sub
End Class
