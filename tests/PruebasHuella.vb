''' <summary>
''' Identificacion por huella (Dispositivo Uru9) con el lector sustituto: su sensor es una carpeta y
''' un dedo es un archivo con un template.
''' </summary>
<Collection("Kiosco")>
Public Class PruebasHuella

    ''' <summary>
    ''' The sensor folder lives under the temp directory, and pConLector deletes and recreates it
    ''' for each test, so a dedo.txt left by an earlier run can never act as a finger.
    ''' </summary>
    Private ReadOnly sSensor As String = IO.Path.Combine(IO.Path.GetTempPath(), "sensor-huellas-pruebas")

    ''' <summary>
    ''' Runs oPrueba with the reader set to Uru9 on the window thread; with bConectado False the
    ''' folder is left missing, so the reader starts out disconnected.
    ''' </summary>
    Private Sub pConLector(ByVal bConectado As Boolean, ByVal oPrueba As Action)
        pPreparar("")
        If IO.Directory.Exists(sSensor) Then IO.Directory.Delete(sSensor, True)
        If bConectado Then IO.Directory.CreateDirectory(sSensor)
        ' The variable points at this folder and is set before pIniciarInteraccionUsuario runs.
        Environment.SetEnvironmentVariable("COMEDOR_LECTOR_HUELLAS", sSensor)
        Try
            pEnUI(Sub()
                      oSistemaCFG.Dispositivo = "Uru9"
                      fPrincipal.pIniciarInteraccionUsuario()
                  End Sub)
            oPrueba()
        Finally
            ' The Finally runs even when an assertion inside oPrueba fails; it stops the engine
            ' and sets BuscarURU, Estado and bOperar back for the next test in the collection.
            pEnUI(Sub()
                      fPrincipal.disURU.EndEngine()
                      oSistemaCFG.BuscarURU = False
                      oSistemaCFG.Estado = 1
                      bOperar = True
                  End Sub)
            ' Setting the variable to Nothing removes it from the process, so later tests don't
            ' see this folder.
            Environment.SetEnvironmentVariable("COMEDOR_LECTOR_HUELLAS", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A finger is placed by writing the template to dedo.txt; the result is True only if fEsperar
    ''' sees oListo hold and the file gone, which means the reader has consumed it.
    ''' </summary>
    Private Function fPonerDedo(ByVal sTemplate As String, ByVal oListo As Func(Of Boolean)) As Boolean
        IO.File.WriteAllText(IO.Path.Combine(sSensor, "dedo.txt"), sTemplate)
        Return fEnUI(Function() fEsperar(Function() oListo() AndAlso Not IO.File.Exists(IO.Path.Combine(sSensor, "dedo.txt"))))
    End Function

    <Fact>
    Public Sub pUnDedoConocidoEmpiezaElPedido()
        pConLector(True, Sub()
                             Assert.Equal("Coloque el dedo en el lector", fEnUI(Function() fPrincipal.lblDato.Text))
                             Assert.True(fPonerDedo("HUELLA-GOMEZ", Function() fPrincipal.lblDato.Text = "Ingrese codigo menu:"))
                             Assert.Equal("Bienvenido Gomez, Juan", fEnUI(Function() fPrincipal.lblTarea.Text))
                         End Sub)
    End Sub

    <Fact>
    Public Sub pUnDedoDesconocidoVuelveAPedirElDedo()
        pConLector(True, Sub()
                             ' Clearing first means a Count above zero can only come from this
                             ' finger.
                             oMensajes.Clear()
                             Assert.True(fPonerDedo("HUELLA-DESCONOCIDA", Function() oMensajes.Count > 0 AndAlso fPrincipal.lblDato.Text = "Coloque el dedo en el lector"))
                             ' An unknown finger leaves the state at 1 and the task label empty,
                             ' so no order was started.
                             Assert.Equal(1, oSistemaCFG.Estado)
                             Assert.Equal("", fEnUI(Function() fPrincipal.lblTarea.Text))
                         End Sub)
    End Sub

    <Fact>
    Public Sub pSinSensorAvisaYTimer1LoTomaCuandoAparece()
        pConLector(False, Sub()
                              Assert.Equal("No esta conectado el lector de huellas", fEnUI(Function() fPrincipal.lblDato.Text))
                              IO.Directory.CreateDirectory(sSensor)
                              ' Timer1_Tick is raised directly through pEvento, so the test
                              ' doesn't depend on the timer's interval; the folder already exists
                              ' by then.
                              pEvento(Function() fPrincipal, "Timer1_Tick", EventArgs.Empty)
                              Assert.Equal("Coloque el dedo en el lector", fEnUI(Function() fPrincipal.lblDato.Text))
                              Assert.True(fPonerDedo("HUELLA-GOMEZ", Function() fPrincipal.lblTarea.Text = "Bienvenido Gomez, Juan"))
                          End Sub)
    End Sub
End Class
