''' <summary>
''' Un comensal servido por tarjeta, como lo usa el kiosco: la tarjeta en txtTarjeta y Enter, luego
''' las teclas que lee formPrincipal_KeyDown.
''' </summary>
<Collection("Kiosco")>
Public Class PruebasConsumo

    ''' <summary>
    ''' Deletes the person's only clock link, so clock 1 no longer admits him.
    ''' </summary>
    Private Const sSinReloj As String = "DELETE FROM rel_persona_reloj;"
    ''' <summary>
    ''' An earlier consumption, id 90, by person 1 a minute ago; cases that need earlier menus add
    ''' consumo_menu rows to it.
    ''' </summary>
    Private Const sUnMinuto As String = "INSERT INTO consumo_persona VALUES (90, 1, now() - interval '1 minute', 1, 'N');"

    ''' <summary>
    ''' "0012345" is expected to find the same person as "12345"; only a successful lookup leaves
    ''' the welcome text in lblTarea, and a failed one leaves it empty.
    ''' </summary>
    <Theory>
    <InlineData("12345", "Ingrese codigo menu:")>
    <InlineData("0012345", "Ingrese codigo menu:")>
    <InlineData("999", "No se encontro la persona")>
    <InlineData("abc", "Error tarjeta !!!")>
    Public Sub pIdentificaPorTarjeta(ByVal sTarjeta As String, ByVal sMensaje As String)
        pPreparar("")
        pTarjeta(sTarjeta)
        Assert.Contains(sMensaje, oMensajes)
        Assert.Equal(If(sMensaje = "Ingrese codigo menu:", "Bienvenido Gomez, Juan", ""), fEnUI(Function() fPrincipal.lblTarea.Text))
    End Sub

    ''' <summary>
    ''' Estado is expected to be 2 once admitted and 1 after a refusal. With the consumption limit
    ''' at 1 per day, the consumption a minute ago triggers a refusal; with the base limit it does
    ''' not.
    ''' </summary>
    <Theory>
    <InlineData(sSinReloj, "No esta habilitado en este comedor")>
    <InlineData("UPDATE persona_comedor SET control_presente = 'S';", "No esta presente en Control de Accesos")>
    <InlineData("UPDATE persona_comedor SET control_presente = 'S'; INSERT INTO dato_permanencia VALUES (1, now() - interval '1 hour', 'S');", "Ingrese codigo menu:")>
    <InlineData("UPDATE parametro_comedor SET control_inhibicion_persona = 'S';" & sUnMinuto, "Inhibido hasta ")>
    <InlineData("UPDATE parametro_comedor SET control_consumos_persona = 'S'; UPDATE persona_comedor SET cantidad_consumo_por_dia = 1;" & sUnMinuto, "Supero consumos permitidos ")>
    <InlineData("UPDATE parametro_comedor SET control_consumos_persona = 'S';" & sUnMinuto, "Ingrese codigo menu:")>
    Public Sub pAdmiteOLoRechaza(ByVal sSQL As String, ByVal sMensaje As String)
        pPreparar(sSQL)
        pTarjeta("12345")
        Assert.Contains(oMensajes, Function(s) s.StartsWith(sMensaje))
        Assert.Equal(If(sMensaje = "Ingrese codigo menu:", 2, 1), oSistemaCFG.Estado)
    End Sub

    <Fact>
    Public Sub pPideDosMenusYCierraConMas()
        ' Two Milanesa at 300 and one Ensalada at 150 are saved as two consumo_menu rows, 750.00
        ' in total; the last consumption list shows Ensalada first.
        pPreparar("")
        pTarjeta("12345")
        pIngresar("10", "2", "", "20", "1")
        pTecla(Keys.Add)
        Assert.Equal("1 1 2 300.00|1 2 1 150.00", fValor("SELECT string_agg(cp.id_persona || ' ' || id_menu || ' ' || cantidad || ' ' || valor_unitario, '|' ORDER BY id_menu) FROM consumo_persona cp JOIN consumo_menu cm USING (id_consumo)"))
        Assert.Contains("No se imprime ticket por configuracion", oMensajes)
        pEnUI(Sub()
                  Assert.Contains(fPrincipal.lvConsumo.Items.Cast(Of ListViewItem), Function(i) i.Text.EndsWith("$ 750.00"))
                  Assert.Equal("Gomez, Juan - Ensalada", fPrincipal.lvUltimosConsumos.Items(0).Text)
                  Assert.Equal("Aproxime la tarjeta al lector", fPrincipal.lblDato.Text)
              End Sub)
    End Sub

    ''' <summary>
    ''' Each case gives menu code and quantity entries separated by "|"; an empty part is a bare
    ''' Enter. With only menu 2 listed for person 1, code 10 is rejected and only the 20 entered
    ''' after it is saved.
    ''' </summary>
    <Theory>
    <InlineData("", "99", "Menu Incorrecto!!!")>
    <InlineData("", "20|2", "Cantidad no permitida.")>
    <InlineData("INSERT INTO rel_persona_comedor_menu VALUES (1, 2);", "10|1|20|1", "Menu NO permitido", "2 1 150.00")>
    <InlineData("", "10|1||10|1", "Error repite menu")>
    <InlineData("UPDATE parametro_comedor SET control_consumos_menu = 'S';" & sUnMinuto & "INSERT INTO consumo_menu VALUES (90, 2, 1, 150);", "20|1", "Error cantidad menu por dia")>
    <InlineData("UPDATE parametro_comedor SET control_horario_menu = 'S'; UPDATE menu SET hora_desde = '23:59', hora_hasta = '00:00' WHERE id_menu = 2;", "20|1", "Error horario de menu")>
    <InlineData("UPDATE parametro_comedor SET control_menus_consumo = 'S'; UPDATE persona_comedor SET menu_por_consumo = 2;", "10|1||20|1", "llego al maximo de items por ticket")>
    Public Sub pRechazaUnItem(ByVal sSQL As String, ByVal sDatos As String, ByVal sMensaje As String, Optional ByVal sRegistrado As String = Nothing)
        pPreparar(sSQL)
        pTarjeta("12345")
        pIngresar(sDatos.Split("|"c))
        Assert.Contains(sMensaje, oMensajes)
        If sRegistrado IsNot Nothing Then
            ' Lo rechazado no queda en el pedido: solo se graba lo que se pidio despues.
            pTecla(Keys.Add)
            Assert.Equal(sRegistrado, fValor("SELECT string_agg(id_menu || ' ' || cantidad || ' ' || valor_unitario, '|') FROM consumo_menu"))
        End If
    End Sub

    ''' <summary>
    ''' One Milanesa at 300 split by balance: 1000 gives 300 from ticket, 0 cash, 700 left; 200
    ''' gives 200 from ticket and 100 cash; 0 gives all 300 in cash.
    ''' </summary>
    <Theory>
    <InlineData(1000, 300, 0, 700)>
    <InlineData(200, 200, 100, 0)>
    <InlineData(0, 0, 300, 0)>
    Public Sub pRepartePorSaldo(ByVal iTicket As Integer, ByVal iEnTicket As Integer, ByVal iEfectivo As Integer, ByVal iSaldo As Integer)
        pPreparar("UPDATE parametro_comedor SET dia_inicio_cierre = 1; UPDATE persona_comedor SET ticket_comida = " & iTicket & ";")
        pTarjeta("12345")
        pIngresar("10", "1")
        pTecla(Keys.Add)
        Assert.Equal({iEnTicket, iEfectivo, iSaldo}, {CInt(oConsumo.pTicket), CInt(oConsumo.pEfectivo), CInt(oConsumo.pSaldo)})
        Assert.Equal(1, fConsumos())
    End Sub

    <Fact>
    Public Sub pSaldoCuentaSoloLoConsumidoDesdeElInicioDelPeriodo()
        ' Only consumption 90 counts toward the balance: 1000 − 2×150 = 700; 91, marked 'S', and
        ' 92, forty days old, are left out.
        pPreparar("UPDATE parametro_comedor SET dia_inicio_cierre = 1;" & sUnMinuto &
                  "INSERT INTO consumo_menu VALUES (90, 2, 2, 150);" &
                  "INSERT INTO consumo_persona VALUES (91, 1, now(), 1, 'S'); INSERT INTO consumo_menu VALUES (91, 1, 1, 300);" &
                  "INSERT INTO consumo_persona VALUES (92, 1, now() - interval '40 days', 1, 'N'); INSERT INTO consumo_menu VALUES (92, 1, 1, 300);")
        Assert.Equal(700.0, fEnUI(Function() fBuscarPersona(-1, "12345", oCNX).saldo))
    End Sub

    <Fact>
    Public Sub pCancelaConMenos()
        pPreparar("")
        pTarjeta("12345")
        pIngresar("10", "1")
        ' Subtract drops the order: nothing is saved and the kiosk waits for the next card.
        pTecla(Keys.Subtract)
        Assert.Contains("Cancelando consumo...", oMensajes)
        Assert.Equal(0, fConsumos())
        Assert.Equal("Aproxime la tarjeta al lector", fEnUI(Function() fPrincipal.lblDato.Text))
    End Sub

    <Fact>
    Public Sub pEmiteElMenuAutomaticoDelHorario()
        ' The automatic row issues two Milanesa from the card alone, with no menu entries, and the
        ' kiosk's menu list shows its time window.
        pPreparar("UPDATE parametro_comedor SET emision_automatica = 'S', dia_inicio_cierre = 1; INSERT INTO comedor_menu_automatico VALUES (1, 1, 2, '00:00', '23:59', 2, NULL);")
        pTarjeta("12345")
        Assert.Contains("Menu Automatico: Milanesa", oMensajes)
        Assert.Equal("1 2 300.00", fValor("SELECT id_menu || ' ' || cantidad || ' ' || valor_unitario FROM consumo_menu"))
        ' El saldo que queda, el que imprime el ticket: 1000 - 600.
        Assert.Equal({600, 0, 400}, {CInt(oConsumo.pTicket), CInt(oConsumo.pEfectivo), CInt(oConsumo.pSaldo)})
        Assert.Contains("00:00 a 23:59 - 1 - Milanesa", fEnUI(Function() fPrincipal.lvCarta.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()))
    End Sub

    <Theory>
    <InlineData("'23:59', '00:00', NULL", "No hay menu Automatico en este horario ")>
    <InlineData("'00:00', '23:59', 2", "Ya consumio un menu excluyente.")>
    Public Sub pNoEmiteElMenuAutomatico(ByVal sVentana As String, ByVal sMensaje As String)
        ' The reversed window 23:59–00:00 offers no automatic menu; with the row's last value 2,
        ' menu 2 already consumed a minute ago blocks it. Either way only the seeded consumption
        ' remains.
        pPreparar("UPDATE parametro_comedor SET emision_automatica = 'S'; INSERT INTO comedor_menu_automatico VALUES (1, 1, 1, " & sVentana & ", NULL);" &
                  sUnMinuto & "INSERT INTO consumo_menu VALUES (90, 2, 1, 150);")
        pTarjeta("12345")
        Assert.Contains(sMensaje, oMensajes)
        Assert.Equal(1, fConsumos())
    End Sub

    <Theory>
    <InlineData("S")>
    <InlineData("N")>
    Public Sub pImprimeElTicket(ByVal sPrecio As String)
        pPreparar("UPDATE parametro_comedor SET dia_inicio_cierre = 1;")
        pEnUI(Sub()
                  oSistemaCFG.ImprimirTicket = "S"
                  oSistemaCFG.ImprimirPrecio = sPrecio
              End Sub)
        ' PDFs already present, so fEsperarTicket waits only for the ticket of this order.
        Dim aAnteriores() As String = fTickets()
        pTarjeta("12345")
        pIngresar("10", "2", "", "20", "1")
        pTecla(Keys.Add)
        Dim sTicket As String = fEsperarTicket(aAnteriores)
        For Each sLinea In {"Gomez, Juan", "002   Milanesa", "001   Ensalada", "TOTAL", "$$ en ticket", "Saldo ticket",
                            "Terminal: Comedor", "Empresa: Comedor Pruebas SA", "CUIT: 30-11111111-1"}
            Assert.Contains(sLinea, sTicket)
        Next
        ' With prices printed, the ticket shows the total 750.00, Milanesa's 300.00 and the ticket
        ' balance left, 1000 − 750 = 250.00.
        Assert.Equal(sPrecio = "S", sTicket.Contains("750.00") AndAlso sTicket.Contains("300.00") AndAlso sTicket.Contains("250.00"))
    End Sub

    <Fact>
    Public Sub pUltimosConsumosGuardaQuince()
        pEnUI(Sub()
                  Dim lvLista As New ListView
                  ' Sixteen entries into a list that keeps fifteen: newest first, so Persona 16
                  ' (even, green) is at index 0, Persona 1 is dropped and Persona 2 is last.
                  For i As Integer = 1 To 16
                      pAgregarUltimoConsumo(lvLista, "Persona " & i, "Menu", i Mod 2 = 0)
                  Next
                  Assert.Equal(15, lvLista.Items.Count)
                  Assert.Equal("Persona 16 - Menu", lvLista.Items(0).Text)
                  Assert.Equal(Color.Green, lvLista.Items(0).ForeColor)
                  Assert.Equal("Persona 2 - Menu", lvLista.Items(14).Text)
              End Sub)
    End Sub
End Class
