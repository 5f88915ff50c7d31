' Sustituto del control ActiveX del lector de huellas (AxZKFPEngXControl.AxZKFPEngX) y de su
' dispositivo, que no se pueden tener aqui. El sensor es una carpeta, nombrada por la variable de
' entorno COMEDOR_LECTOR_HUELLAS; un dedo es un archivo de texto puesto en ella con un template.
' El lector toma el archivo, lo borra y lanza los eventos de una captura en el hilo de la ventana.
' La identificacion compara de verdad el template capturado con los cargados en el cache.
Namespace Global.AxZKFPEngXControl

    Public Class IZKFPEngXEvents_OnCaptureEvent
        Public actionResult As Boolean

        Public Sub New(ByVal pResultado As Boolean)
            actionResult = pResultado
        End Sub
    End Class

    Public Class IZKFPEngXEvents_OnImageReceivedEvent
    End Class

    Public Class AxZKFPEngX
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Const sVariableSensor As String = "COMEDOR_LECTOR_HUELLAS"

        Public Event OnFingerTouching(ByVal sender As Object, ByVal e As EventArgs)
        Public Event OnImageReceived(ByVal sender As Object, ByVal e As IZKFPEngXEvents_OnImageReceivedEvent)
        Public Event OnCapture(ByVal sender As Object, ByVal e As IZKFPEngXEvents_OnCaptureEvent)
        Public Event OnFingerLeaving(ByVal sender As Object, ByVal e As EventArgs)

        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public Property FPEngineVersion As String

        Private WithEvents oVigia As New System.Windows.Forms.Timer With {.Interval = 500}
        Private sCarpeta As String
        Private sTemplate As String = ""
        Private bCapturando As Boolean
        Private oCaches As New Dictionary(Of Integer, List(Of KeyValuePair(Of Integer, String)))

        ''' <summary>
        ''' 0 listo; 2 sin sensor (variable sin valor o carpeta inexistente).
        ''' </summary>
        Public Function InitEngine() As Integer
            sCarpeta = Environment.GetEnvironmentVariable(sVariableSensor)
            If String.IsNullOrEmpty(sCarpeta) OrElse Not IO.Directory.Exists(sCarpeta) Then
                Return 2
            End If
            bCapturando = True
            oVigia.Start()
            Return 0
        End Function

        Public Sub EndEngine()
            oVigia.Stop()
            bCapturando = False
        End Sub

        Public Sub BeginCapture()
            bCapturando = True
        End Sub

        Public Function CreateFPCacheDB() As Integer
            Dim iHandle As Integer = oCaches.Count + 1
            oCaches(iHandle) = New List(Of KeyValuePair(Of Integer, String))
            Return iHandle
        End Function

        Public Sub AddRegTemplateStrToFPCacheDB(ByVal fpcHandle As Integer, ByVal iClave As Integer, ByVal sHuella As String)
            oCaches(fpcHandle).Add(New KeyValuePair(Of Integer, String)(iClave, sHuella))
        End Sub

        ''' <summary>
        ''' Devuelve la clave cuyo template es igual al dado, o -1.
        ''' </summary>
        Public Function IdentificationFromStrInFPCacheDB(ByVal fpcHandle As Integer, ByVal sHuella As String, ByRef iPuntaje As Integer, ByRef iProcesados As Integer) As Integer
            iProcesados = 0
            If Not oCaches.ContainsKey(fpcHandle) Then Return -1
            For Each oPar In oCaches(fpcHandle)
                iProcesados += 1
                If oPar.Value = sHuella Then Return oPar.Key
            Next
            Return -1
        End Function

        Public Function GetTemplateAsString() As String
            Return sTemplate
        End Function

        ''' <summary>
        ''' El sustituto no tiene imagen que dibujar.
        ''' </summary>
        Public Sub PrintImageEllipseAt(ByVal hdc As Long, ByVal x As Integer, ByVal y As Integer, ByVal ancho As Integer, ByVal alto As Integer, ByVal colorFondo As Integer)
        End Sub

        Private Sub oVigia_Tick(sender As Object, e As EventArgs) Handles oVigia.Tick
            If Not bCapturando OrElse Not IO.Directory.Exists(sCarpeta) Then Exit Sub
            Dim aArchivos() As String = IO.Directory.GetFiles(sCarpeta)
            If aArchivos.Length = 0 Then Exit Sub
            Array.Sort(aArchivos)

            oVigia.Stop()
            bCapturando = False
            sTemplate = IO.File.ReadAllText(aArchivos(0)).Trim()
            IO.File.Delete(aArchivos(0))

            RaiseEvent OnFingerTouching(Me, EventArgs.Empty)
            RaiseEvent OnImageReceived(Me, New IZKFPEngXEvents_OnImageReceivedEvent)
            RaiseEvent OnCapture(Me, New IZKFPEngXEvents_OnCaptureEvent(sTemplate <> ""))
            RaiseEvent OnFingerLeaving(Me, EventArgs.Empty)
            If bCapturando Then oVigia.Start()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
