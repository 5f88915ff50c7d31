''' <summary>
''' Sin la base central el kiosco sirve desde sus copias locales y guarda en Consumos.txt; al volver
''' la base, Timer2 reconecta y sube lo pendiente.
''' </summary>
<Collection("Kiosco")>
Public Class PruebasLocal

    Private Shared ReadOnly Property sPendientes As String
        Get
            Return IO.Path.Combine(Kiosco.sDirectorio, "Consumos.txt")
        End Get
    End Property

    ''' <summary>
    ''' Syncs the local copies while the connection still works, then reconnects to a database name
    ''' that doesn't exist, so the kiosk is left without its central base.
    ''' </summary>
    Private Shared Sub pSinBase()
        pEnUI(Sub()
                  fSincronizarDatos(oCNX)
                  oSistemaCFG.bdCC = "base_inexistente"
                  pConectarBD()
                  ' The real name is put back but not reconnected, so a later pConectarBD or
                  ' Timer2 tick can reach the base again.
                  oSistemaCFG.bdCC = Kiosco.sBase
              End Sub)
    End Sub

    <Fact>
    Public Sub pSirveSinBaseYSubeAlReconectar()
        pPreparar("")
        pSinBase()
        pTarjeta("12345")
        pIngresar("10", "1")
        pTecla(Keys.Add)
        ' Nothing reaches the central tables; the order goes to Consumos.txt as a single
        ' semicolon-separated line instead.
        Assert.Equal(0, fConsumos())
        Dim aCampos() As String = IO.File.ReadAllLines(sPendientes).Single().Split(";"c)
        ' Only fields 0, 2, 3, 4, 5 and 17 are compared; the date in field 1 and the other slots
        ' aren't checked, and 300 is the price of the item entered with code 10.
        Assert.Equal({"1", "1", "1", "300", "-1", "1"}, {aCampos(0), aCampos(2), aCampos(3), aCampos(4), aCampos(5), aCampos(17)})
        Assert.Equal("OK - En uso", fEnUI(Function() fPrincipal.lblBDLocal.Text))

        ' The tick reconnects, uploads the pending line and deletes the file, and the status label
        ' then reads Conectado.
        pEvento(Function() fPrincipal, "Timer2_Tick", EventArgs.Empty)
        Assert.Equal("1 1 300.00", fValor("SELECT id_persona || ' ' || cantidad || ' ' || valor_unitario FROM consumo_persona JOIN consumo_menu USING (id_consumo)"))
        Assert.False(IO.File.Exists(sPendientes))
        Assert.Equal("Conectado", fEnUI(Function() fPrincipal.lblEstadoBD.Text))
    End Sub

    <Fact>
    Public Sub pUnRenglonQueNoSeGrabaNoDejaElPedidoAMedias()
        pPreparar("")
        ' Renaming the table makes writing the order's line fail while the connection stays up;
        ' the Finally restores the name even if a step throws.
        pEjecutar("ALTER TABLE consumo_menu RENAME TO consumo_menu_cerrada")
        Try
            pTarjeta("12345")
            pIngresar("10", "1")
            pTecla(Keys.Add)
        Finally
            pEjecutar("ALTER TABLE consumo_menu_cerrada RENAME TO consumo_menu")
        End Try
        ' None of the order is left in the central base; the whole order is kept in the file and
        ' the screen goes back to asking for the card.
        Assert.Equal(0, fConsumos())
        Assert.Single(IO.File.ReadAllLines(sPendientes))
        Assert.Equal("Aproxime la tarjeta al lector", fEnUI(Function() fPrincipal.lblDato.Text))

        pEvento(Function() fPrincipal, "Timer2_Tick", EventArgs.Empty)
        ' string_agg joins the rows with '|', so any duplicate upload would show up as a longer
        ' string than this single row.
        Assert.Equal("1 1 300.00", fValor("SELECT string_agg(id_persona || ' ' || cantidad || ' ' || valor_unitario, '|') FROM consumo_persona JOIN consumo_menu USING (id_consumo)"))
        Assert.Equal(1, fConsumos())
    End Sub

    <Fact>
    Public Sub pUnaLineaQueNoSubeNoDejaLasAnterioresNiTomaElArchivo()
        pPreparar("")
        pSinBase()
        ' The two lines differ only in date and in field 2, which is 9 in the second line; the
        ' test checks that when a line fails to upload, no line is uploaded and both stay in the
        ' file.
        IO.File.WriteAllLines(sPendientes, {"1;2026-12-01 12:00;1;1;300;-1;-1;0;-1;-1;0;-1;-1;0;-1;-1;0;1",
                                            "1;2026-12-02 12:00;9;1;300;-1;-1;0;-1;-1;0;-1;-1;0;-1;-1;0;1"})
        Try
            pEvento(Function() fPrincipal, "Timer2_Tick", EventArgs.Empty)
            Assert.Equal(0, fConsumos())
            Assert.Equal(2, IO.File.ReadAllLines(sPendientes).Length)

            ' El archivo queda libre: si la base vuelve a fallar, el pedido se anota en el.
            pEnUI(Sub() bLeerLocal = True)
            Assert.Equal(-999, fEnUI(Function() fGrabarConsumo(oConsumo, oCNX)))
        Finally
            ' pSinBase left the kiosk without its base, so the file is removed and the connection
            ' restored even when an assertion fails.
            IO.File.Delete(sPendientes)
            pEnUI(Sub() pConectarBD())
        End Try
    End Sub

    <Fact>
    Public Sub pGrabaYSubePreciosConDecimalesConComaDecimal()
        pPreparar("UPDATE rel_lista_precio_menu SET precio = 80.5 WHERE id_menu = 3;")
        ' La cultura de este hilo pasa al hilo de ventanas en cada Invoke.
        Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' es-AR writes decimals with a comma, so the price 80.5 would come out as 80,5 wherever a
        ' number is turned into text with the current culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-AR")
        Try
            pTarjeta("12345")
            pIngresar("30", "1")
            ' The first order is saved while connected and the second, after pSinBase, goes to the
            ' file; after the Timer2 upload both rows must read 80.50.
            pTecla(Keys.Add)
            pSinBase()
            pTarjeta("12345")
            pIngresar("30", "1")
            pTecla(Keys.Add)
            pEvento(Function() fPrincipal, "Timer2_Tick", EventArgs.Empty)
            Assert.Equal("3 1 80.50|3 1 80.50", fValor("SELECT string_agg(id_menu || ' ' || cantidad || ' ' || valor_unitario, '|') FROM consumo_menu"))
            Assert.Equal(2, fConsumos())
            Assert.False(IO.File.Exists(sPendientes))
        Finally
            ' The thread's culture is restored even if an assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = oCultura
            IO.File.Delete(sPendientes)
        End Try
    End Sub

    <Fact>
    Public Sub pBuscaLocalPorTarjetaYCuentaLosPendientes()
        pPreparar("")
        pSinBase()
        ' Two lines belong to person 1 and one to person 2, so the local lookup must count 2 for
        ' person 1 and take 12:30 on the 3rd as the latest.
        IO.File.WriteAllLines(sPendientes, {"1;2026-12-01 12:00;1;1;300;-1;-1;0;-1;-1;0;-1;-1;0;-1;-1;0;1",
                                            "2;2026-12-02 12:00;1;1;300;-1;-1;0;-1;-1;0;-1;-1;0;-1;-1;0;1",
                                            "1;2026-12-03 12:30;2;1;150;-1;-1;0;-1;-1;0;-1;-1;0;-1;-1;0;1"})
        Try
            ' The card is looked up with its zero-padded number, and -1 is passed as the first
            ' argument.
            Dim oLocal As cPersona = fEnUI(Function() fBuscarPersona(-1, "0000012345", oCNX))
            Assert.Equal({"1", "Gomez, Juan", "2", "03/12/2026 12:30:00"},
                         {CStr(oLocal.idPersona), oLocal.Apynom, CStr(oLocal.Consumidos), oLocal.UltimoConsumo.ToString("dd/MM/yyyy HH:mm:ss")})
            ' A card that isn't in the local copies gives a person whose idPersona is -1.
            Assert.Equal(-1, fEnUI(Function() fBuscarPersona(-1, "0000054321", oCNX)).idPersona)
        Finally
            IO.File.Delete(sPendientes)
            pEnUI(Sub() pConectarBD())
        End Try
    End Sub
End Class
