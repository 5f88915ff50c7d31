''' <summary>
''' Checks the state the kiosk reaches on startup through the shared Kiosco fixture. The first test
''' reads the labels, the globals and the first line of Persona.txt as the initial load left them,
''' without calling pPreparar. The second runs Timer1_Tick with BuscarRELOJ set and expects clock 1
''' to be found while BuscarURU stays off and no message about the fingerprint reader appears.
''' </summary>
<Collection("Kiosco")>
Public Class PruebasArranque

    <Fact>
    Public Sub pArrancaConectadoConSuConfiguracion()
        pEnUI(Sub()
                  Assert.Equal("Conectado", fPrincipal.lblEstadoBD.Text)
                  Assert.Equal({"PostgreSQL", Kiosco.sBase, "localhost", "sysdba", "Comedor", "Tarjeta"},
                               {fPrincipal.lblMotor.Text, fPrincipal.lblBD.Text, fPrincipal.lblServer.Text,
                                fPrincipal.lblUser.Text, fPrincipal.lblReloj.Text, fPrincipal.lblDispositivo.Text})
                  Assert.Equal("Comedor: Comedor", Global.ComedorVirtual.My.MyProject.Forms.FormFondo.lblComedor.Text)
                  Assert.Equal(1, oSistemaCFG.IdReloj)
                  Assert.Equal("Comedor Pruebas SA", oSistemaCFG.RazonSocial)
                  Assert.Equal("00:00", oParametrosComedor.CorteDia)
                  Assert.Equal("Aproxime la tarjeta al lector", fPrincipal.lblDato.Text)
              End Sub)
        ' Gomez's fixture row as exported; ticket_comida 1000 is written as 1000.00.
        Assert.Equal("1;Juan;Gomez;12345;L1;1;2;1000.00;00:30;1;12345;3;N",
                     IO.File.ReadAllLines(IO.Path.Combine(Kiosco.sDirectorio, "Persona.txt"))(0))
    End Sub

    <Fact>
    Public Sub pTimer1UbicaElRelojDeTarjetaSinEncenderElLectorDeHuellas()
        pPreparar("")
        pEnUI(Sub() oSistemaCFG.BuscarRELOJ = True)
        pEvento(Function() fPrincipal, "Timer1_Tick", EventArgs.Empty)
        Assert.Equal(1, oSistemaCFG.IdReloj)
        Assert.False(oSistemaCFG.BuscarURU)
        Assert.DoesNotContain("lector de huellas NO conectado", oMensajes)
    End Sub
End Class
