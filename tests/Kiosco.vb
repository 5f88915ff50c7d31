Imports System.Data.Odbc

''' <summary>
''' El kiosco de las pruebas: una base PostgreSQL propia (cronos_pruebas) con las filas de cada
''' prueba, un info.cfg propio y formPrincipal abierto, como lo abre el programa, en un hilo de
''' ventanas propio. Los mensajes que muestra lblDato y las cajas de mensaje se anotan.
''' </summary>
Public Class Kiosco
    ''' <summary>
    ''' Database that the constructor drops and recreates and that pEscribirCfg writes as bdCC, so
    ''' the kiosk under test never touches another database; the startup test expects lblBD to show
    ''' this name.
    ''' </summary>
    Public Const sBase As String = "cronos_pruebas"
    ''' <summary>
    ''' Ends in "Database=" so each caller appends the database: "postgres" to drop and create
    ''' sBase, sBase for everything else.
    ''' </summary>
    Public Const sConexionOdbc As String = "Driver={PostgreSQL Unicode};Server=localhost;Uid=sysdba;Pwd=masterkey;Database="
    ''' <summary>
    ''' Fixture rows the tests count on: Gomez, Juan with card 12345, linked only to clock 1; menu
    ''' codes 10, 20 and 30 priced 300, 150 and 80 in price list 1, so two Milanesa and one Ensalada
    ''' make 2×300 + 150 = 750.00.
    ''' </summary>
    Public Const sDatosBase As String =
        "INSERT INTO empresa VALUES (1, 'Comedor Pruebas SA', 'Calle Uno 100', '30-11111111-1', NULL);" &
        "INSERT INTO reloj VALUES (1, 1, 'Comedor', 6, NULL), (2, 1, 'Comedor Planta 2', 6, NULL), (3, 1, 'Molinete', 1, NULL);" &
        "INSERT INTO parametro_comedor VALUES (1, 1, '00:00', 'N', 'N', 'N', 'N', 'N', 'N', NULL, 'N', 0);" &
        "INSERT INTO persona VALUES (1, 1, 'Gomez', 'Juan', 'L1', '12345', '12345', NULL);" &
        "INSERT INTO persona_comedor VALUES (1, 1, 1, 2, 1000, '00:30', 3, 'N', NULL);" &
        "INSERT INTO menu VALUES (1, 1, '10', 'Milanesa', 2, 2, '00:00', '23:59', NULL), (2, 1, '20', 'Ensalada', 1, 1, '00:00', '23:59', NULL)," &
        " (3, 1, '30', 'Flan', 1, 1, '00:00', '23:59', NULL);" &
        "INSERT INTO rel_lista_precio_menu VALUES (1, 1, 300), (1, 2, 150), (1, 3, 80);" &
        "INSERT INTO rel_persona_reloj VALUES (1, 1);" &
        "INSERT INTO huella_persona VALUES (1, 1, 'HUELLA-GOMEZ');"

    ''' <summary>
    ''' Every text lblDato takes, in order; pPreparar clears it last, so a test sees only the
    ''' messages its own actions produce.
    ''' </summary>
    Public Shared oMensajes As New List(Of String)
    ''' <summary>
    ''' "title: text" of each message box pCerrarCajas closed since the last pPreparar.
    ''' </summary>
    Public Shared oCajas As New List(Of String)
    Public Shared sDirectorio As String
    Private Shared oHiloUI As Threading.Thread
    ''' <summary>
    ''' Control created on the UI thread only so that Invoke has a handle to marshal calls to that
    ''' thread.
    ''' </summary>
    Private Shared oUI As Control

    ''' <summary>
    ''' Read it inside pEnUI, fEnUI or pEvento, as the tests do, so it resolves to the form shown on
    ''' the UI thread.
    ''' </summary>
    Public Shared ReadOnly Property fPrincipal As formPrincipal
        Get
            Return Global.ComedorVirtual.My.MyProject.Forms.formPrincipal
        End Get
    End Property

    Public Shared ReadOnly Property fCarta As FormCarta
        Get
            Return Global.ComedorVirtual.My.MyProject.Forms.FormCarta
        End Get
    End Property

    ''' <summary>
    ''' xUnit builds this once for the "Kiosco" collection: a fresh database, a fresh info.cfg, then
    ''' the UI thread and a shown formPrincipal, in that order, because the form reads the
    ''' configuration and the rows as it loads.
    ''' </summary>
    Public Sub New()
        Dim sRaiz As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the output folder until src/esquema.sql is found, e.g. "/p/bin/Debug/" →
        ' "/p/bin" → "/p"; TrimEnd keeps a trailing slash from giving back the same folder. With
        ' no such ancestor, GetDirectoryName ends at Nothing and Path.Combine throws.
        While Not IO.File.Exists(IO.Path.Combine(sRaiz, "src", "esquema.sql"))
            sRaiz = IO.Path.GetDirectoryName(sRaiz.TrimEnd("/"c))
        End While
        ' Connects to "postgres" because a database cannot be dropped from a connection to itself;
        ' WITH (FORCE) drops it even while sessions from an earlier run are still connected.
        Using oCnx As New OdbcConnection(sConexionOdbc & "postgres")
            oCnx.Open()
            Call New OdbcCommand("DROP DATABASE IF EXISTS " & sBase & " WITH (FORCE)", oCnx).ExecuteNonQuery()
            Call New OdbcCommand("CREATE DATABASE " & sBase, oCnx).ExecuteNonQuery()
        End Using
        pEjecutar(IO.File.ReadAllText(IO.Path.Combine(sRaiz, "src", "esquema.sql")))

        sDirectorio = Global.ComedorVirtual.My.MyProject.Application.Info.DirectoryPath
        ' Card device and no maximizing, the configuration the other tests expect and restore.
        pEscribirCfg("Tarjeta", "N")
        ' Removes leftover .txt files so the Persona.txt read by the startup test is the one
        ' written in this run.
        For Each sArchivo In IO.Directory.GetFiles(sDirectorio, "*.txt")
            IO.File.Delete(sArchivo)
        Next
        pPrepararBase("")

        ' Signals that oUI exists; without waiting, pEnUI below would call Invoke on Nothing.
        Dim oListo As New Threading.ManualResetEvent(False)
        oHiloUI = New Threading.Thread(
            Sub()
                oUI = New Control()
                oUI.CreateControl()
                ' Every 200 ms closes open message boxes; a modal box left open would hold the UI
                ' thread and block every later pEnUI call.
                Dim oCerrador As New Timer With {.Interval = 200}
                AddHandler oCerrador.Tick, AddressOf pCerrarCajas
                oCerrador.Start()
                oListo.Set()
                ' Message loop with no main form; the thread is a background one, so it does not
                ' keep the test process alive.
                Application.Run()
            End Sub)
        oHiloUI.SetApartmentState(Threading.ApartmentState.STA)
        oHiloUI.IsBackground = True
        oHiloUI.Start()
        oListo.WaitOne()
        pEnUI(Sub()
                  ' Attached before Show so the messages set while the form loads are recorded
                  ' too.
                  AddHandler fPrincipal.lblDato.TextChanged, Sub() oMensajes.Add(fPrincipal.lblDato.Text)
                  fPrincipal.Show()
                  ' Pumps messages until lblBD shows sBase, i.e. the form has read info.cfg, for
                  ' at most 20 seconds; a timeout is not reported here.
                  fEsperar(Function() fPrincipal.lblBD.Text = sBase)
              End Sub)
    End Sub

    ''' <summary>
    ''' Line order matters: tests read the saved file by index, 5 = Reloj, 6 = Dispositivo, 9 =
    ''' UltimosConsumos.
    ''' </summary>
    Public Shared Sub pEscribirCfg(ByVal sDispositivo As String, ByVal sMaximizar As String)
        IO.File.WriteAllLines(IO.Path.Combine(sDirectorio, "info.cfg"), {"serverCC=localhost", "motorCC=PostgreSQL",
            "userCC=sysdba", "passCC=masterkey", "bdCC=" & sBase, "Reloj=Comedor", "Dispositivo=" & sDispositivo,
            "ImprimirPrecio=S", "ImprimirTicket=N", "UltimosConsumos=N", "maximizarListas=" & sMaximizar})
    End Sub

    ''' <summary>
    ''' Cierra las cajas de mensaje que abre el programa y anota su titulo y su texto.
    ''' </summary>
    Private Shared Sub pCerrarCajas(sender As Object, e As EventArgs)
        ' Copied with ToList because closing a form changes OpenForms while it is being walked.
        ' The private text field is read by reflection; if it is not found, oCampo is Nothing and
        ' the recorded text after ": " is empty.
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If oForm.GetType().Name = "MessageBoxForm" Then
                Dim oCampo = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                oCajas.Add(oForm.Text & ": " & CStr(oCampo?.GetValue(oForm)))
                oForm.Close()
            End If
        Next
    End Sub

    Public Shared Sub pEjecutar(ByVal sSQL As String)
        Using oCnx As New OdbcConnection(sConexionOdbc & sBase)
            oCnx.Open()
            ' DateStyle is a session setting, so it is prepended to each batch; date literals in
            ' test SQL are read day first.
            Call New OdbcCommand("SET DateStyle = 'ISO, DMY';" & sSQL, oCnx).ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function fValor(ByVal sSQL As String) As Object
        Using oCnx As New OdbcConnection(sConexionOdbc & sBase)
            oCnx.Open()
            Return New OdbcCommand(sSQL, oCnx).ExecuteScalar()
        End Using
    End Function

    Public Shared Sub pPrepararBase(ByVal sSQL As String)
        ' One batch: TRUNCATE … CASCADE empties every table the program uses, the base rows
        ' follow, then the test's SQL, which can therefore update or delete base rows.
        pEjecutar("TRUNCATE empresa, reloj, parametro_comedor, persona, persona_comedor, menu, rel_lista_precio_menu," &
                  " rel_persona_reloj, rel_persona_comedor_menu, comedor_menu_automatico, consumo_persona, consumo_menu," &
                  " huella_persona, dato_permanencia CASCADE;" & sDatosBase & sSQL)
    End Sub

    ''' <summary>
    ''' Filas base mas las de la prueba; el kiosco conectado relee los parametros, como su Timer1, y
    ''' espera al proximo comensal.
    ''' </summary>
    Public Shared Sub pPreparar(ByVal sSQL As String)
        ' Resets globals an earlier test may have changed: card device, no ticket, price printed;
        ' reconnects if needed and rereads parametro_comedor, since the test SQL may change it.
        ' The logs are cleared last, so messages from this reset are not counted.
        pPrepararBase(sSQL)
        pEnUI(Sub()
                  bLeerLocal = False
                  oSistemaCFG.Dispositivo = "Tarjeta"
                  oSistemaCFG.ImprimirTicket = "N"
                  oSistemaCFG.ImprimirPrecio = "S"
                  If Not oSistemaCFG.BDConectada Then pConectarBD()
                  oParametrosComedor = fLeerParametrosComedor(oCNX, False)
                  bOperar = True
                  fPrincipal.pIniciarInteraccionUsuario()
                  oMensajes.Clear()
                  oCajas.Clear()
              End Sub)
    End Sub

    Public Shared Sub pEnUI(ByVal oAccion As Action)
        Dim oError As Exception = Nothing
        ' Runs the action on the UI thread and waits; any exception, including a failed Assert, is
        ' kept and rethrown on the test thread with the original as InnerException.
        oUI.Invoke(Sub()
                       Try
                           oAccion()
                       Catch ex As Exception
                           oError = ex
                       End Try
                   End Sub)
        If oError IsNot Nothing Then Throw New Exception(oError.Message, oError)
    End Sub

    ''' <summary>
    ''' pEnUI with a result, for values that must be read on the UI thread.
    ''' </summary>
    Public Shared Function fEnUI(Of T)(ByVal oFuncion As Func(Of T)) As T
        Dim oResultado As T
        pEnUI(Sub() oResultado = oFuncion())
        Return oResultado
    End Function

    ''' <summary>
    ''' Polls every 20 ms, pumping messages with DoEvents, and evaluates the condition once more
    ''' after the limit, so a success at the last moment still gives True.
    ''' </summary>
    Public Shared Function fEsperar(ByVal oCondicion As Func(Of Boolean), Optional ByVal iSegundos As Integer = 20) As Boolean
        Dim dLimite As Date = Now.AddSeconds(iSegundos)
        While Not oCondicion() AndAlso Now < dLimite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return oCondicion()
    End Function

    ''' <summary>
    ''' Llama a un manejador de eventos privado del formulario, en el hilo de ventanas: las
    ''' instancias por defecto de My.Forms son propias de cada hilo.
    ''' </summary>
    Public Shared Sub pEvento(ByVal oFormulario As Func(Of Form), ByVal sMetodo As String, ByVal e As EventArgs)
        pEnUI(Sub()
                  Dim oForm As Form = oFormulario()
                  ' The handler is found by name among non-public instance methods and gets the
                  ' form itself as sender; a wrong name makes GetMethod return Nothing and the
                  ' call fail inside pEnUI.
                  oForm.GetType().GetMethod(sMetodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm, {oForm, e})
              End Sub)
    End Sub

    ''' <summary>
    ''' Una tecla en formPrincipal, que la recibe en su KeyDown (KeyPreview).
    ''' </summary>
    Public Shared Sub pTecla(ByVal eTecla As Keys)
        ' pTarjeta and pIngresar reach formPrincipal only through this handler.
        pEvento(Function() fPrincipal, "formPrincipal_KeyDown", New KeyEventArgs(eTecla))
    End Sub

    ''' <summary>
    ''' Reruns Load and then Activated so the form rereads info.cfg, as the configuration tests do
    ''' after it changes.
    ''' </summary>
    Public Shared Sub pReiniciar()
        pEvento(Function() fPrincipal, "formPrincipal_Load", EventArgs.Empty)
        pEvento(Function() fPrincipal, "formPrincipal_Activated", EventArgs.Empty)
    End Sub

    Public Shared Sub pTarjeta(ByVal sTarjeta As String)
        pEnUI(Sub() fPrincipal.txtTarjeta.Text = sTarjeta)
        pTecla(Keys.Enter)
    End Sub

    ''' <summary>
    ''' Escribe cada dato en txtDato y lo confirma con Enter; un dato vacio es Enter solo.
    ''' </summary>
    Public Shared Sub pIngresar(ByVal ParamArray aDatos() As String)
        ' One pEnUI per datum, so the KeyDown handler finishes with each datum before the next is
        ' written.
        For Each sDato In aDatos
            pEnUI(Sub() fPrincipal.txtDato.Text = sDato)
            pTecla(Keys.Enter)
        Next
    End Sub

    Public Shared Function fConsumos() As Integer
        Return CInt(fValor("SELECT count(*) FROM consumo_persona"))
    End Function

    ''' <summary>
    ''' El texto del proximo ticket que deja la impresora PDF en ~/PDF.
    ''' </summary>
    Public Shared Function fEsperarTicket(ByVal aAnteriores As String()) As String
        ' Polls ~/PDF for files not in aAnteriores and converts each with pdftotext -layout to
        ' standard output; a file that fails to convert or lacks "CUIT" is tried again on the next
        ' pass. After 30 seconds without a ticket it gives "".
        Dim dLimite As Date = Now.AddSeconds(30)
        While Now < dLimite
            For Each sPdf In fTickets().Except(aAnteriores)
                Dim oProceso = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & sPdf & """ -") With {
                    .UseShellExecute = False, .RedirectStandardOutput = True})
                ' Output is read to the end before WaitForExit, so a full pipe cannot block
                ' pdftotext.
                Dim sTexto As String = oProceso.StandardOutput.ReadToEnd()
                oProceso.WaitForExit()
                If oProceso.ExitCode = 0 AndAlso sTexto.Contains("CUIT") Then Return sTexto
            Next
            Threading.Thread.Sleep(300)
        End While
        Return ""
    End Function

    Public Shared Function fTickets() As String()
        Dim sCarpeta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        ' No folder gives an empty array, so a missing ~/PDF means no ticket rather than an
        ' exception.
        If Not IO.Directory.Exists(sCarpeta) Then Return {}
        Return IO.Directory.GetFiles(sCarpeta, "*.pdf")
    End Function
End Class

''' <summary>
''' Every test class marked Collection("Kiosco") shares one Kiosco and its tests do not run in
''' parallel, which the shared form, globals and database require.
''' </summary>
<CollectionDefinition("Kiosco")>
Public Class ColeccionKiosco
    Implements ICollectionFixture(Of Kiosco)
End Class
