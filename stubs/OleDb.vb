' Reemplazo de las clases de System.Data.OleDb que usa el programa. Mono no implementa OleDb y los
' proveedores OLE DB que nombra el codigo son componentes de Windows. Estas clases, compiladas
' dentro del programa, tienen prioridad sobre las de System.Data y pasan el trabajo a
' System.Data.Odbc con el driver "PostgreSQL Unicode" de unixodbc; los parametros "?" se
' envian por posicion, como en OLE DB. Solo el proveedor de PostgreSQL esta instalado aqui.
Imports System.Data.Odbc

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String = ""
        Friend oConexion As OdbcConnection

        Public ReadOnly Property State As ConnectionState
            Get
                If oConexion Is Nothing Then Return ConnectionState.Closed
                Return oConexion.State
            End Get
        End Property

        ''' <summary>
        ''' Unlike System.Data.OleDb, values are split at every ';' with no quoting, a missing Data
        ''' Source, location, User ID or password key throws KeyNotFoundException, and calling Open
        ''' on an open connection disposes it and opens a new one instead of throwing
        ''' InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            Dim oValores As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each sParte As String In ConnectionString.Split(";"c)
                Dim iIgual As Integer = sParte.IndexOf("="c)
                If iIgual > 0 Then oValores(sParte.Substring(0, iIgual).Trim()) = sParte.Substring(iIgual + 1)
            Next
            Dim sProveedor As String = ""
            oValores.TryGetValue("Provider", sProveedor)
            If sProveedor <> "PostgreSQL OLE DB Provider" Then
                Throw New InvalidOperationException("El proveedor '" & sProveedor & "' no esta instalado en este equipo.")
            End If
            Dim oCadena As New OdbcConnectionStringBuilder()
            oCadena.Driver = "PostgreSQL Unicode"
            oCadena("Server") = oValores("Data Source")
            oCadena("Database") = oValores("location")
            oCadena("Uid") = oValores("User ID")
            oCadena("Pwd") = oValores("password")
            If oConexion IsNot Nothing Then oConexion.Dispose()
            oConexion = New OdbcConnection(oCadena.ConnectionString)
            oConexion.Open()
        End Sub

        Public Sub Close()
            If oConexion IsNot Nothing Then oConexion.Close()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            If oConexion Is Nothing Then Throw New InvalidOperationException("La conexion no esta abierta.")
            Return New OleDbTransaction(oConexion.BeginTransaction())
        End Function
    End Class

    Public Class OleDbTransaction
        Friend oTransaccion As OdbcTransaction

        Friend Sub New(ByVal pTransaccion As OdbcTransaction)
            oTransaccion = pTransaccion
        End Sub

        Public Sub Commit()
            oTransaccion.Commit()
        End Sub

        Public Sub Rollback()
            oTransaccion.Rollback()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend oValores As New List(Of Object)

        ''' <summary>
        ''' The name is ignored and nothing is returned, unlike the library's AddWithValue, which
        ''' returns the new OleDbParameter; values bind in the order they are added, as OLE DB "?"
        ''' markers do.
        ''' </summary>
        Public Sub AddWithValue(ByVal sNombre As String, ByVal oValor As Object)
            oValores.Add(oValor)
        End Sub

        Public Sub Clear()
            oValores.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function fCrearComando() As OdbcCommand
            If Connection Is Nothing OrElse Connection.oConexion Is Nothing Then
                Throw New InvalidOperationException("La conexion no esta abierta.")
            End If
            Dim oComando As New OdbcCommand(CommandText, Connection.oConexion)
            If Transaction IsNot Nothing Then oComando.Transaction = Transaction.oTransaccion
            For Each oValor As Object In Parameters.oValores
                oComando.Parameters.AddWithValue("?", oValor)
            Next
            Return oComando
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(fCrearComando().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using oComando As OdbcCommand = fCrearComando()
                Return oComando.ExecuteNonQuery()
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Lee la primera fila por adelantado para saber si hay filas; las columnas se buscan por nombre
    ''' sin distinguir mayusculas, como en ADO.NET.
    ''' </summary>
    Public Class OleDbDataReader
        Private oLector As OdbcDataReader
        Private bLeida As Boolean
        Private bHayFila As Boolean

        Friend Sub New(ByVal pLector As OdbcDataReader)
            oLector = pLector
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                If Not bLeida Then
                    bHayFila = oLector.Read()
                    bLeida = True
                End If
                Return bHayFila
            End Get
        End Property

        Public Function Read() As Boolean
            If bLeida Then
                bLeida = False
                Return bHayFila
            End If
            Return oLector.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal sColumna As String) As Object
            Get
                For i As Integer = 0 To oLector.FieldCount - 1
                    If String.Equals(oLector.GetName(i), sColumna, StringComparison.OrdinalIgnoreCase) Then
                        Return oLector.GetValue(i)
                    End If
                Next
                Throw New IndexOutOfRangeException(sColumna)
            End Get
        End Property

        Public Sub Close()
            oLector.Close()
        End Sub
    End Class

End Namespace
