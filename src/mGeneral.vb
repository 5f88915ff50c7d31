' Keeps the shared state and data routines for recording menu orders (consumos) for people.
' Configuration, parameters, the current person, the current menu and the current order live in
' module-level objects that the routines read and fill. Each lookup first queries the database
' through an OleDbConnection while bLeerLocal is False. An exception there sets bLeerLocal, marks
' the database as disconnected and falls through, in the same call, to semicolon-separated text
' files in the application folder. fSincronizarDatos rebuilds those files and uploads the orders
' that fGrabarConsumo appended to Consumos.txt while offline, so the field positions it writes
' must match what each local reader indexes. Most queries filter by idEmpresa or IdReloj, which
' pBuscarReloj sets.
Imports System.Data.OleDb

Module mGeneral

    ''' <summary>
    ''' Terminal configuration shared through oSistemaCFG. pConectarBD builds its connection string
    ''' from the connection fields, and pBuscarReloj fills IdReloj, idEmpresa and the company
    ''' fields.
    ''' </summary>
    Public Class cSistemaCFG
        Public bdCC As String
        ''' <summary>
        ''' Compared with bdSQL, bdPG, bdORA and bdFB to choose the connection string and, in
        ''' several queries, the SQL date syntax.
        ''' </summary>
        Public motorCC As String
        Public serverCC As String
        Public userCC As String
        Public passCC As String
        ''' <summary>
        ''' Matched against reloj.descripcion by pBuscarReloj to find IdReloj and idEmpresa.
        ''' </summary>
        Public Reloj As String
        ''' <summary>
        ''' Stays -1 until pBuscarReloj finds a row. It selects the automatic menus and is stored
        ''' with each recorded order.
        ''' </summary>
        Public IdReloj As Long
        ''' <summary>
        ''' Stays -1 until pBuscarReloj finds a row. It filters parameters, menus, people and
        ''' templates in the lookups and in synchronization.
        ''' </summary>
        Public idEmpresa As Long
        Public RazonSocial As String
        Public Direccion As String
        Public cuit As String
        Public Tarjeta As Boolean
        ''' <summary>
        ''' fInicializarURU compares this with dUru9 and dUru10 to set the engine version. Any other
        ''' value leaves the version as it was.
        ''' </summary>
        Public Dispositivo As String
        Public BuscarURU As Boolean
        Public BuscarRELOJ As Boolean
        ''' <summary>
        ''' In this module it is set True only by a successful pConectarBD. The database failure
        ''' handlers set it False.
        ''' </summary>
        Public BDConectada As Boolean
        Public Estado As Integer
        Public ImprimirPrecio As String
        Public ImprimirTicket As String
        Public UltimosConsumos As String
        ''' <summary>
        ''' Declared as String, but fFormatearTarjeta uses it as the number of characters to pad to.
        ''' </summary>
        Public DigitosTarjeta As String
        Public maximizarListas As String
    End Class

    ''' <summary>
    ''' Per-company rules that fLeerParametrosComedor reads from the parameter row or from its local
    ''' copy. Each Boolean comes from an 'S'/'N' value, and anything other than 'S' reads as False.
    ''' </summary>
    Public Class cParametrosComedor
        Public IdParametroComedor As Long
        ''' <summary>
        ''' Time of day as 'HH:mm' text, appended to today's date. Counts of "today's" consumptions
        ''' start at this time rather than at midnight.
        ''' </summary>
        Public CorteDia As String
        Public ControlPersonaInhibicion As Boolean
        Public ControlPersonaHorario As Boolean
        Public ControlPersonaConsumo As Boolean
        Public ControlMenuHorario As Boolean
        Public ControlMenuConsumo As Boolean
        Public ControlConsumoMenu As Boolean
        Public EmisionAutomaticaTicket As Boolean
        Public ControlPresente As Boolean
        ''' <summary>
        ''' Day of the month on which the balance period starts. fBuscarPersona computes
        ''' totalConsumido and saldo only when this is above 0.
        ''' </summary>
        Public InicioCierre As Integer
    End Class

    ''' <summary>
    ''' Menu returned by fBuscarMenu or fBuscarMenuID. An idMenu of -1 means no match was found.
    ''' </summary>
    Public Class cMenu
        Public idMenu As Long
        Public Codigo As String
        Public descripcion As String
        Public cantidadPorConsumo As Integer
        Public cantidadPorDia As Integer
        ''' <summary>
        ''' Both bounds are 'HH:mm' text. fControlMenuHorario converts them to minutes and treats
        ''' the window as inclusive.
        ''' </summary>
        Public horaDesde As String
        Public horaHasta As String
        ''' <summary>
        ''' The check functions set this to errMenuConsumo, errMenuHorario or errMenuDuplicado when
        ''' a check fails. A passing check does not clear it.
        ''' </summary>
        Public controlError As String
    End Class

    ''' <summary>
    ''' One order with up to five menu slots, each holding an id, a code, a quantity and a unit
    ''' price. fGrabarConsumo stores slot 1 in every case and slots 2 to 5 only when their id is
    ''' above 0.
    ''' </summary>
    Public Class cConsumo
        Public idPersona As Long
        Public ApyNom As String
        Public fecha As Date
        Public idMenu1 As Long
        Public codMenu1 As String
        Public cantMenu1 As Integer
        Public precioMenu1 As Double
        Public idMenu2 As Long
        Public codMenu2 As String
        Public cantMenu2 As Integer
        Public precioMenu2 As Double
        Public idMenu3 As Long
        Public codMenu3 As String
        Public cantMenu3 As Integer
        Public precioMenu3 As Double
        Public idMenu4 As Long
        Public codMenu4 As String
        Public cantMenu4 As Integer
        Public precioMenu4 As Double
        Public idMenu5 As Long
        Public codMenu5 As String
        Public cantMenu5 As Integer
        Public precioMenu5 As Double
        Public totalConsumo As Double
        Public pTicket As Double
        Public pEfectivo As Double
        Public pSaldo As Double
        Public MotivoNoConsumo As String
        ''' <summary>
        ''' Menu id read from the automatic-menu configuration. Inicializar sets it to -1, and the
        ''' local automatic-menu file also holds -1 when there is no such menu.
        ''' </summary>
        Public menuExcluyente As Long

        ''' <summary>
        ''' Marks all five slots unused (id and quantity -1, price 0) and clears the person and
        ''' payment fields. fecha, the menu codes and totalConsumo keep their previous values.
        ''' </summary>
        Public Sub Inicializar()
            idPersona = -1
            ApyNom = ""
            idMenu1 = -1
            idMenu2 = -1
            idMenu3 = -1
            idMenu4 = -1
            idMenu5 = -1
            cantMenu1 = -1
            cantMenu2 = -1
            cantMenu3 = -1
            cantMenu4 = -1
            cantMenu5 = -1
            precioMenu1 = 0
            precioMenu2 = 0
            precioMenu3 = 0
            precioMenu4 = 0
            precioMenu5 = 0
            MotivoNoConsumo = ""
            menuExcluyente = -1
            pTicket = 0
            pEfectivo = 0
            pSaldo = 0
        End Sub

        ''' <summary>
        ''' Sums quantity times price over all five slots. Unused slots add nothing because their
        ''' price is 0, even though their quantity is -1. With slot 1 at 2 x 150 and the other four
        ''' initialized, the total is 300 + 4 x (-1 x 0) = 300.
        ''' </summary>
        Public Sub CalcularTotal()
            totalConsumo = cantMenu1 * precioMenu1 + cantMenu2 * precioMenu2 + cantMenu3 * precioMenu3 + _
                           cantMenu4 * precioMenu4 + cantMenu5 * precioMenu5

        End Sub
    End Class

    Public Class cReloj

    End Class

    ''' <summary>
    ''' Person record that fBuscarPersona returns. It combines the person row, the dining profile,
    ''' today's consumption figures, the balance, the allowed relojes and menus, and presence.
    ''' </summary>
    Public Class cPersona
        Public idPersona As Long
        Public idPersonaComedor As Long
        Public idListaPrecios As Long
        Public ConsumosPorDia As Integer
        Public TicketComida As Double
        ''' <summary>
        ''' Held in minutes, converted from 'HH:mm' text by fHoraStrInt.
        ''' </summary>
        Public TiempoInhibicion As Integer
        Public Apynom As String
        Public Legajo As String
        ''' <summary>
        ''' Inicializar sets this to one year before the call. fBuscarPersona replaces it with the
        ''' latest consumption when inhibition control is on, or when it reads the local files.
        ''' </summary>
        Public UltimoConsumo As Date
        ''' <summary>
        ''' From the database, this is the number of orders since today's CorteDia. From local
        ''' files, it is the number of lines for the person in Consumos.txt.
        ''' </summary>
        Public Consumidos As Integer
        Public Relojes As List(Of Long)
        ''' <summary>
        ''' Ids of the menus the person may order. An empty list makes fControlMenuPersona accept
        ''' any menu.
        ''' </summary>
        Public Menus As List(Of Long)
        Public menusPorConsumo As Integer
        Public totalConsumido As Double
        ''' <summary>
        ''' TicketComida minus totalConsumido, floored at 0 by fBuscarPersona.
        ''' </summary>
        Public saldo As Double
        Public presente As Boolean
        ''' <summary>
        ''' 'S' or 'N' text copied from the dining profile. The separate presente flag records
        ''' whether a recent presence row was found.
        ''' </summary>
        Public control_presente As String

        ''' <summary>
        ''' Gives every field a defined starting value and creates new empty lists, so the Add calls
        ''' in fBuscarPersona never meet a Nothing list.
        ''' </summary>
        Public Sub Inicializar()
            idPersona = -1
            idPersonaComedor = -1
            idListaPrecios = -1
            ConsumosPorDia = 0
            TicketComida = 0
            TiempoInhibicion = 0
            Apynom = ""
            Legajo = ""
            UltimoConsumo = Now.AddYears(-1)
            Consumidos = 0
            Relojes = New List(Of Long)
            Menus = New List(Of Long)
            menusPorConsumo = 0
            presente = False
            control_presente = "N"
            totalConsumido = 0
            saldo = 0
        End Sub
    End Class

    ''' <summary>
    ''' Values that oSistemaCFG.motorCC is compared with in pConectarBD and in the branches that
    ''' choose the date syntax.
    ''' </summary>
    Public Const bdPG As String = "PostgreSQL"
    Public Const bdSQL As String = "MS-SQL Server"
    Public Const bdORA As String = "Oracle"
    Public Const bdFB As String = "FirebirdSuperServer"
    ''' <summary>
    ''' Values of oSistemaCFG.Dispositivo that fInicializarURU checks.
    ''' </summary>
    Public Const dUru9 As String = "Uru9"
    Public Const dUru10 As String = "Uru10"
    Public Const dTarjeta As String = "Tarjeta"
    ''' <summary>
    ''' Results of fInicializarURU. eOK means success, and each negative code stands for one group
    ''' of non-zero InitEngine results.
    ''' </summary>
    Public Const eOK As Integer = 1
    Public Const eUruDriver As Integer = -1
    Public Const eUruNoConectado As Integer = -2
    Public Const eUruOtro As Integer = -3
    ''' <summary>
    ''' Module-wide instances shared by these routines and the form code. fBuscarConsumoAutomatico,
    ''' fControlConsumoMenus, fControlMenuDuplicado and fControlMenuPersona read oPersona or oMenu
    ''' directly instead of taking them as parameters.
    ''' </summary>
    Public oSistemaCFG As New cSistemaCFG
    Public oParametrosComedor As New cParametrosComedor
    Public oPersona As New cPersona
    Public oMenu As New cMenu
    Public oConsumo As New cConsumo
    ''' <summary>
    ''' Each pConectarBD call replaces this connection with a new one.
    ''' </summary>
    Public oCNX As OleDbConnection
    ''' <summary>
    ''' Cache handle returned by fCargarBufferHuellas and stored here by fInicializarURU.
    ''' </summary>
    Public fpcHandle As Integer
    Public bOperar As Boolean
    ''' <summary>
    ''' While True, lookups skip the database and read the local text files. The database failure
    ''' handlers set it, and in this module only a successful pConectarBD clears it.
    ''' </summary>
    Public bLeerLocal As Boolean
    Public Const pedirMenu As String = "Ingrese codigo menu:"
    Public Const pedirCantidad As String = "Ingrese cantidad:"
    Public Const pedirContinuar As String = "Desea continuar pidiendo?"
    ''' <summary>
    ''' The limit of five matches the number of menu slots in cConsumo.
    ''' </summary>
    Public Const llegoMaximo As String = "Llego al maximo de 5 items"
    Public Const llegoMaximoItems As String = "llego al maximo de items por ticket"
    Public Const estPERSONA As Integer = 1
    Public Const estCONSUMO As Integer = 2
    Public Const estSINCRONIZANDO As Integer = 3
    ''' <summary>
    ''' Texts that the check functions store in cMenu.controlError.
    ''' </summary>
    Public Const errMenuConsumo As String = "Error cantidad menu por dia"
    Public Const errMenuHorario As String = "Error horario de menu"
    Public Const errMenuDuplicado As String = "Error repite menu"
    Public Const tSI As String = "S"
    Public Const tNO As String = "N"

#Region "Auxiliares"
    ''' <summary>
    ''' Returns the dining parameters for oSistemaCFG.idEmpresa. They come from the database, or
    ''' from Parametro_comedor.txt when bLeerLocal is True on entry or becomes True during the call.
    ''' With no matching row, or an unreadable file, the result keeps its defaults: every flag
    ''' False, InicioCierre 0 and CorteDia Nothing.
    ''' </summary>
    Function fLeerParametrosComedor(ByVal oCNX As Data.OleDb.OleDbConnection, ByVal escribirLOG As Boolean) As cParametrosComedor
        Dim Result As New cParametrosComedor
        Dim rdLector As Data.OleDb.OleDbDataReader
        Dim cmd As New Data.OleDb.OleDbCommand

        cmd.Connection = oCNX

        If bLeerLocal = False Then
            If escribirLOG Then
                pEscribirLog("Leyendo parametros comedor BD")
            End If
            Try
                ' Only a Closed connection is reopened here. An open connection is reused as it
                ' is.
                If oCNX.State = ConnectionState.Closed Then
                    oCNX.Open()
                End If

                cmd.CommandText = "SELECT * FROM parametro_comedor WHERE id_empresa = " & oSistemaCFG.idEmpresa
                rdLector = cmd.ExecuteReader

                ' Each row overwrites the result, so if the company has several rows the last one
                ' read wins.
                While rdLector.Read
                    Result.CorteDia = rdLector("corte_dia")
                    If rdLector("control_inhibicion_persona") = "S" Then
                        Result.ControlPersonaInhibicion = True
                    Else
                        Result.ControlPersonaInhibicion = False
                    End If
                    If rdLector("control_horario_persona") = "S" Then
                        Result.ControlPersonaHorario = True
                    Else
                        Result.ControlPersonaHorario = False
                    End If
                    If rdLector("control_consumos_persona") = "S" Then
                        Result.ControlPersonaConsumo = True
                    Else
                        Result.ControlPersonaConsumo = False
                    End If
                    If rdLector("control_consumos_menu") = "S" Then
                        Result.ControlMenuConsumo = True
                    Else
                        Result.ControlMenuConsumo = False
                    End If
                    If rdLector("control_horario_menu") = "S" Then
                        Result.ControlMenuHorario = True
                    Else
                        Result.ControlMenuHorario = False
                    End If
                    If rdLector("emision_automatica") = "S" Then
                        Result.EmisionAutomaticaTicket = True
                    Else
                        Result.EmisionAutomaticaTicket = False
                    End If
                    ' Only this column is tested for null before its comparison. A null value
                    ' reads as False.
                    If IsDBNull(rdLector("control_menus_consumo")) = False Then
                        If rdLector("control_menus_consumo") = "S" Then
                            Result.ControlConsumoMenu = True
                        Else
                            Result.ControlConsumoMenu = False
                        End If
                    Else
                        Result.ControlConsumoMenu = False
                    End If

                    Result.IdParametroComedor = rdLector("id_parametro_comedor")
                    Result.InicioCierre = rdLector("dia_inicio_cierre")

                    If rdLector("control_presente") = "S" Then
                        Result.ControlPresente = True
                    Else
                        Result.ControlPresente = False
                    End If
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fLeerParametrosComedor")
                ' Setting the flag here makes the local block below run in this same call, so a
                ' database failure still produces parameters when the file is readable.
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            pEscribirLog("Leyendo parametros comedor LOCAL")
            Try
                Dim oSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Parametro_comedor.txt")
                Dim linea() As String
                ' Only the first line is read. Its ';' fields follow the order fSincronizarDatos
                ' writes: CorteDia, the seven 'S'/'N' flags, then control_presente and
                ' dia_inicio_cierre. A missing or empty file throws here, which leaves the
                ' defaults in place.
                linea = oSR.ReadLine().Split(";")

                Result.CorteDia = linea(0)
                If linea(1) = "S" Then
                    Result.ControlPersonaInhibicion = True
                Else
                    Result.ControlPersonaInhibicion = False
                End If
                If linea(2) = "S" Then
                    Result.ControlPersonaHorario = True
                Else
                    Result.ControlPersonaHorario = False
                End If
                If linea(3) = "S" Then
                    Result.ControlPersonaConsumo = True
                Else
                    Result.ControlPersonaConsumo = False
                End If
                If linea(4) = "S" Then
                    Result.ControlMenuConsumo = True
                Else
                    Result.ControlMenuConsumo = False
                End If
                If linea(5) = "S" Then
                    Result.ControlMenuHorario = True
                Else
                    Result.ControlMenuHorario = False
                End If
                If linea(6) = "S" Then
                    Result.EmisionAutomaticaTicket = True
                Else
                    Result.EmisionAutomaticaTicket = False
                End If
                If linea(7) = "S" Then
                    Result.ControlConsumoMenu = True
                Else
                    Result.ControlConsumoMenu = False
                End If
                Result.ControlPresente = False
                Result.InicioCierre = 0

                ' A line with only the first eight fields keeps ControlPresente False and
                ' InicioCierre 0.
                If linea.Length > 8 Then
                    If linea(8) = "S" Then
                        Result.ControlPresente = True
                    Else
                        Result.ControlPresente = False
                    End If
                    Result.InicioCierre = linea(9)
                End If

                oSR.Close()
            Catch ex As Exception
                pEscribirLog("Error al leer local los parametros de comedor. Error: " & ex.Message & ". Posiblemente el archivo esta vacio por no haberse conectado nunca a la base de datos")
                formPrincipal.lblEstadoBD.Text = "Error de conexion + error info Local"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
            End Try
        End If


        Return Result

    End Function

    ''' <summary>
    ''' Opens a new connection from the oSistemaCFG settings and records the outcome in bLeerLocal,
    ''' BDConectada and the status labels. On success it clears bLeerLocal, enables Timer1 and
    ''' disables Timer2. On failure it sets bLeerLocal, so the lookups that follow read the local
    ''' files.
    ''' </summary>
    Sub pConectarBD()
        Try
            pEscribirLog("Conectando a la BD ...")

            ' The previous connection is closed before it is replaced. A reader still open on it
            ' cannot be used after this point.
            If oCNX IsNot Nothing Then oCNX.Close()
            oCNX = New OleDbConnection

            ' For bdFB, or any motorCC value not listed, no connection string is assigned. Open
            ' then fails and the Catch branch switches to local mode.
            Select Case oSistemaCFG.motorCC
                Case bdSQL
                    oCNX.ConnectionString = "Provider=SQLOLEDB;Server=" & oSistemaCFG.serverCC & _
                                            ";Database=" & oSistemaCFG.bdCC & ";Uid=" & oSistemaCFG.userCC & _
                                            ";Pwd=" & oSistemaCFG.passCC & ";"
                Case bdPG
                    oCNX.ConnectionString = "Provider=PostgreSQL OLE DB Provider;Data Source=" & _
                                            oSistemaCFG.serverCC & ";location=" & oSistemaCFG.bdCC & _
                                            ";User ID=" & oSistemaCFG.userCC & ";password=" & _
                                            oSistemaCFG.passCC & ";"
                Case bdORA
                    oCNX.ConnectionString = "Provider=msdaora;Data Source=" & oSistemaCFG.bdCC & _
                                            ";User Id=" & oSistemaCFG.userCC & ";Password=" & oSistemaCFG.passCC & ";"
                Case bdFB
            End Select

            oCNX.Open()

            formPrincipal.lblEstadoBD.Text = "Conectado"
            formPrincipal.lblEstadoBD.ForeColor = Color.Green
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = True
            ' In this module, clearing the flag here is the only way to leave local mode.
            bLeerLocal = False
            formPrincipal.lblBDLocal.Text = ""
            formPrincipal.lblBDLocal.Refresh()
            formPrincipal.Timer1.Enabled = True
            formPrincipal.Timer2.Enabled = False


        Catch ex As Exception
            pEscribirLog("Error conetando a la base de datos. Error: " & ex.Message & ". servidor= " & oSistemaCFG.serverCC & ". bd= " & oSistemaCFG.bdCC & ". funcion= pConectarBD")
            ' This handler does not enable Timer2, unlike the lookup handlers.
            bLeerLocal = True

            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
        End Try
    End Sub

    ''' <summary>
    ''' Finds this terminal's reloj row by its description, then the company of that reloj, from the
    ''' database or from Reloj.txt and Empresa.txt. The company step must come after the reloj step
    ''' because it filters by the idEmpresa just found. Both ids stay -1 when nothing matches.
    ''' </summary>
    Sub pBuscarReloj()
        Dim rdLector As Data.OleDb.OleDbDataReader
        Dim cmd As New Data.OleDb.OleDbCommand

        cmd.Connection = oCNX
        ' Both ids are reset first, so a miss leaves -1 rather than a value from an earlier call.
        oSistemaCFG.IdReloj = -1
        oSistemaCFG.idEmpresa = -1
        If bLeerLocal = False Then
            pEscribirLog("Buscando reloj BD")
            Try
                ' This routine reopens the connection only when it is in the Broken state.
                If oCNX.State = ConnectionState.Broken Then
                    oCNX.Open()
                End If

                ' Single quotes in the description are doubled so the text stays one SQL literal.
                ' If several rows match, the last one read sets the ids.
                cmd.CommandText = "SELECT * FROM reloj where fecha_baja is null and descripcion = '" & Replace(oSistemaCFG.Reloj, "'", "''") & "'"
                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    oSistemaCFG.IdReloj = rdLector("id_reloj")
                    oSistemaCFG.idEmpresa = rdLector("id_empresa")
                    oSistemaCFG.BuscarRELOJ = False
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error buscando reloj: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarReloj")
                bLeerLocal = True
                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            pEscribirLog("Buscando reloj Local.")
            Try
                Dim oSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Reloj.txt")
                Dim linea() As String

                ' Reloj.txt holds id_reloj;id_empresa;descripcion, so the first two fields give
                ' the two ids.
                linea = oSR.ReadLine().Split(";")

                oSistemaCFG.IdReloj = linea(0)
                oSistemaCFG.idEmpresa = linea(1)
                oSistemaCFG.BuscarRELOJ = False
                oSR.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                pEscribirLog("Error buscando reloj local: " & ex.Message & ". Posiblemente el archivo este vacio por no haberse conectado nunca a la base de datos.")
                formPrincipal.lblBDLocal.Text = "Error info Local"
                formPrincipal.lblBDLocal.ForeColor = Color.Red
                formPrincipal.lblBDLocal.Refresh()
            End Try
        End If

        ' Tested again because a failure in the reloj step sets bLeerLocal. In that case the
        ' company also comes from the local file.
        If bLeerLocal = False Then
            pEscribirLog("Buscando Empresa BD")
            Try
                ' If idEmpresa is still -1, no row matches and RazonSocial, Direccion and cuit
                ' keep their previous values.
                cmd.CommandText = "SELECT * FROM empresa  where fecha_baja is null and id_empresa = " & oSistemaCFG.idEmpresa
                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    oSistemaCFG.RazonSocial = rdLector("razon_social")
                    oSistemaCFG.Direccion = rdLector("domicilio")
                    oSistemaCFG.cuit = rdLector("cuit")
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error buscando empresa: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarReloj")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            pEscribirLog("Buscando Empresa LOCAL")
            Try
                Dim oSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Empresa.txt")
                Dim linea() As String

                ' Empresa.txt holds id_empresa;razon_social;domicilio;cuit. Field 0 is skipped
                ' because idEmpresa already came from the reloj step.
                linea = oSR.ReadLine().Split(";")

                oSistemaCFG.RazonSocial = linea(1)
                oSistemaCFG.Direccion = linea(2)
                oSistemaCFG.cuit = linea(3)

                oSR.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                pEscribirLog("Error buscando empresa local: " & ex.Message & ". Posiblemente el archivo este vacio por no haberse conectado nunca a la base de datos.")
                formPrincipal.lblBDLocal.Text = "Error info Local"
                formPrincipal.lblBDLocal.ForeColor = Color.Red
                formPrincipal.lblBDLocal.Refresh()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates a template cache on the engine control, loads into it the stored templates of the
    ''' company's people, and returns the cache handle. Each template is added under a key made of
    ''' the person id followed by the finger number, as text. For example, person 12 with finger 3
    ''' gives the key '123'.
    ''' </summary>
    Function fCargarBufferHuellas(ByRef URU As AxZKFPEngXControl.AxZKFPEngX) As Integer
        Dim Rdr As OleDbDataReader
        Dim Cmd As New OleDbCommand
        Dim my_key As String
        Dim my_key_array() As String
        Dim Result As Integer
        Dim Rtemplate As String

        Result = -1
        ' The cache is created before either source is read, so the handle is returned even when
        ' no template could be loaded.
        Result = URU.CreateFPCacheDB()
        If bLeerLocal = False Then
            pEscribirLog("Cargando huellas BD")
            Try
                Cmd.Connection = oCNX

                If oCNX.State = ConnectionState.Broken Then
                    oCNX.Open()
                End If

                ' Rows are ordered by person and finger, the same order in which fSincronizarDatos
                ' writes Huella_persona.txt.
                Cmd.CommandText = "select * from huella_persona where id_persona in" & _
                                  "(select id_persona from persona where id_empresa = " & oSistemaCFG.idEmpresa & _
                                  ") order by id_persona, dedo"

                Rdr = Cmd.ExecuteReader()

                While Rdr.Read
                    my_key = Rdr("id_persona").ToString & Rdr("dedo").ToString
                    Rtemplate = Rdr("huella")

                    URU.AddRegTemplateStrToFPCacheDB(Result, my_key, Rtemplate)
                End While
                Rdr.Close()
            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & Cmd.CommandText & ". Rutina fCargaBufferHuellas BD")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        ' Reached in local mode, or right after the database read failed. Templates added before
        ' the failure stay in the cache, and the file's templates are added to the same handle.
        If bLeerLocal = True Then
            pEscribirLog("Cargando huellas LOCAL")
            Try
                Dim oSr As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Huella_persona.txt")

                While Not oSr.EndOfStream
                    ' Each line is person;finger;template, and the first two fields are joined
                    ' into the same key the database branch builds.
                    my_key_array = oSr.ReadLine().Split(";")
                    my_key = my_key_array(0) & my_key_array(1)
                    Rtemplate = my_key_array(2)
                    URU.AddRegTemplateStrToFPCacheDB(Result, my_key, Rtemplate)
                End While
                oSr.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                ' A local failure is shown in a message box rather than logged, unlike the
                ' database branch.
                MessageBox.Show("Error: " & ex.Message, "Rutina fCargaBufferHuellas LOCAL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Starts the engine. When InitEngine returns 0, it loads the template cache into fpcHandle and
    ''' sets the engine version from oSistemaCFG.Dispositivo. Otherwise it ends the engine, sets
    ''' BuscarURU and returns eUruDriver for 1, eUruNoConectado for 2, or eUruOtro for any other
    ''' value.
    ''' </summary>
    Function fInicializarURU(ByVal disURU As AxZKFPEngXControl.AxZKFPEngX) As Integer
        Dim resultado As Integer
        Dim iRet As Integer

        resultado = eOK
        iRet = disURU.InitEngine()

        If iRet = 0 Then
            oSistemaCFG.BuscarURU = False
            formPrincipal.lblDato.Text = "Cargando huellas en memoria ..."
            ' The cache is loaded before FPEngineVersion is set.
            fpcHandle = fCargarBufferHuellas(disURU)
            If oSistemaCFG.Dispositivo = dUru9 Then
                disURU.FPEngineVersion = "9"
            End If
            If oSistemaCFG.Dispositivo = dUru10 Then
                disURU.FPEngineVersion = "10"
            End If
            resultado = eOK
        ElseIf iRet = 1 Then
            resultado = eUruDriver
            disURU.EndEngine()
            oSistemaCFG.BuscarURU = True
        ElseIf iRet = 2 Then
            resultado = eUruNoConectado
            disURU.EndEngine()
            oSistemaCFG.BuscarURU = True
        Else
            resultado = eUruOtro
            disURU.EndEngine()
            oSistemaCFG.BuscarURU = True
        End If
        Return resultado
    End Function
#End Region

#Region "Funciones"
    ''' <summary>
    ''' Loads a person by id or by card text. It fills the profile, today's consumption count, the
    ''' last consumption, the balance, the allowed relojes and menus, and presence. Each database
    ''' stage has its own handler that sets bLeerLocal and jumps to buscarLocal, so a failure at any
    ''' stage makes the call finish from the local files. idPersona stays -1 when nobody matches.
    ''' </summary>
    Function fBuscarPersona(ByVal id As Long, ByVal tarjeta As String, ByVal cnx As OleDbConnection) As cPersona
        Dim result As New cPersona
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim mensaje As String = ""
        Dim auxFecha As String
        Dim fechaDesde As Date

        result.Inicializar()
        formPrincipal.lblDato.Text = "Buscando persona ..."

        auxFecha = ""

        ' When neither id nor card is positive, the initialized person is returned without any
        ' query.
        If id <= 0 And tarjeta <= 0 Then
            Return result
        End If

        If bLeerLocal = False Then
            pEscribirLog("Buscando persona BD. id: " & id & " - tarj: " & tarjeta)
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If

                If id > 0 Then
                    cmd.CommandText = "SELECT p.id_persona, p.apellido, p.nombre, p.legajo, " & _
                                      "pc.id_persona_comedor, pc.id_lista_precio, " & _
                                      " pc.cantidad_consumo_por_dia, pc.ticket_comida, pc.tiempo_inhibicion, " & _
                                      "pc.menu_por_consumo, pc.control_presente " & _
                                      " FROM persona p, persona_comedor pc " & _
                                      " WHERE p.id_persona = " & id & " and " & _
                                      "p.fecha_baja is null and " & _
                                      "p.id_persona = pc.id_persona and " & _
                                      "       pc.fecha_baja is null"
                End If

                ' If both an id and a card are given, this query replaces the id query above, so
                ' the card takes precedence.
                If tarjeta > 0 Then
                    cmd.CommandText = "SELECT p.id_persona, p.apellido, p.nombre, p.legajo, " & _
                                      "pc.id_persona_comedor, pc.id_lista_precio, " & _
                                      " pc.cantidad_consumo_por_dia, pc.ticket_comida, pc.tiempo_inhibicion, " & _
                                      "pc.menu_por_consumo, pc.control_presente " & _
                                      " FROM persona p, persona_comedor pc " & _
                                      " WHERE p.tarjeta_zk = ? and " & _
                                      "p.fecha_baja is null and " & _
                                      "p.id_persona = pc.id_persona and " & _
                                      "       pc.fecha_baja is null"
                    ' OLE DB uses positional '?' markers, so this single value fills the one
                    ' marker. The card text is passed exactly as given.
                    cmd.Parameters.AddWithValue("?", tarjeta)
                End If

                mensaje = "buscando persona"

                rdLector = cmd.ExecuteReader
                ' Parameters are cleared right after execution, so the later queries on the same
                ' command, which have no markers, carry no stale value.
                cmd.Parameters.Clear()

                ' When the card text finds nobody, the query is retried with the card converted to
                ' a number and back to text. This drops leading zeros, so '0000012345' is retried
                ' as '12345'.
                If Not rdLector.HasRows AndAlso tarjeta > 0 Then
                    rdLector.Close()
                    cmd.CommandText = "SELECT p.id_persona, p.apellido, p.nombre, p.legajo, " & _
                                      "pc.id_persona_comedor, pc.id_lista_precio, " & _
                                      " pc.cantidad_consumo_por_dia, pc.ticket_comida, pc.tiempo_inhibicion, " & _
                                      "pc.menu_por_consumo, pc.control_presente " & _
                                      " FROM persona p, persona_comedor pc " & _
                                      " WHERE p.tarjeta_zk = ? and " & _
                                      "p.fecha_baja is null and " & _
                                      "p.id_persona = pc.id_persona and " & _
                                      "       pc.fecha_baja is null"
                    cmd.Parameters.AddWithValue("?", CLng(tarjeta).ToString)

                    rdLector = cmd.ExecuteReader
                    cmd.Parameters.Clear()
                End If

                ' Each matching row overwrites the result. mensaje records the last field read, so
                ' the handler's log shows how far the read got. The presence label on
                ' formPrincipal is updated here as a side effect.
                While rdLector.Read
                    result.idPersona = rdLector("id_persona")
                    result.Apynom = rdLector("apellido") & ", " & rdLector("nombre")
                    result.Legajo = rdLector("legajo")
                    result.ConsumosPorDia = rdLector("cantidad_consumo_por_dia")
                    mensaje = "cant cons x dia"
                    result.idListaPrecios = rdLector("id_lista_precio")
                    mensaje = "id lista precio"
                    result.idPersonaComedor = rdLector("id_persona_comedor")
                    mensaje = "id pers comedor"
                    result.TicketComida = rdLector("ticket_comida")
                    mensaje = "ticket comida"
                    ' tiempo_inhibicion arrives as 'HH:mm' text and is stored in minutes, so
                    ' '01:30' becomes 90.
                    result.TiempoInhibicion = fHoraStrInt(rdLector("tiempo_inhibicion"))
                    mensaje = "tiempo inhibicion"
                    ' A null menu_por_consumo leaves menusPorConsumo at 0.
                    If IsDBNull(rdLector("menu_por_consumo")) = False Then
                        result.menusPorConsumo = rdLector("menu_por_consumo")
                    End If
                    mensaje = "menu x consumo"
                    result.control_presente = rdLector("control_presente")
                    mensaje = "control presente"
                    If result.control_presente = "S" Then
                        formPrincipal.lblPresente.Text = "Si"
                        formPrincipal.lblPresente.ForeColor = Color.Green
                    Else
                        formPrincipal.lblPresente.Text = "No"
                        formPrincipal.lblPresente.ForeColor = Color.Red
                    End If
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error buscando persona (estado: " & mensaje & "): " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try
            mensaje = "ultimo consumo"

            Try
                ' The last consumption is looked up only when inhibition control is on. Otherwise
                ' UltimoConsumo keeps the one-year-old default from Inicializar.
                If oParametrosComedor.ControlPersonaInhibicion Then
                    If result.idPersona > 0 Then
                        cmd.CommandText = "select max(fecha) as ultimoConsumo from consumo_persona where id_persona = " & result.idPersona
                        rdLector = cmd.ExecuteReader

                        While rdLector.Read
                            If IsDBNull(rdLector("ultimoconsumo")) = False Then
                                result.UltimoConsumo = rdLector("ultimoconsumo")
                            Else
                                result.UltimoConsumo.AddDays(-30)
                            End If
                        End While
                        rdLector.Close()
                    End If
                End If
            Catch ex As Exception
                pEscribirLog("Error buscando ultimo consumo: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try

            Try
                ' Counts the person's orders since CorteDia on the current date. The count is of
                ' order rows, not of menu quantities.
                If oParametrosComedor.ControlPersonaConsumo Then
                    If result.idPersona > 0 Then

                        ' For bdSQL the start is built as 'yyyy-MM-dd HH:mm' and converted with
                        ' style 102. Other engines get the first ten characters of Now as text, so
                        ' that format depends on the system's date settings.
                        If oSistemaCFG.motorCC = bdSQL Then
                            auxFecha = Now.Year.ToString & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00") _
                                       & " " & oParametrosComedor.CorteDia
                            cmd.CommandText = "select count(*) as cantidad" & _
                                              " from consumo_persona where fecha >= convert(smalldatetime,'" & auxFecha & "',102) " & _
                                              " and id_persona = " & result.idPersona
                        Else
                            cmd.CommandText = "select count(*) as cantidad" & _
                                              " from consumo_persona where fecha >= '" & Mid(Now.ToString, 1, 10) & _
                                              " " & oParametrosComedor.CorteDia & "' and id_persona = " & result.idPersona
                        End If

                        rdLector = cmd.ExecuteReader

                        While rdLector.Read
                            result.Consumidos = rdLector("cantidad")
                        End While
                        rdLector.Close()
                    End If
                End If
            Catch ex As Exception
                pEscribirLog("Error consumos en la fecha: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try

            Try
                ' The balance is computed only when InicioCierre is above 0. The period starts at
                ' CorteDia on day InicioCierre of this month once today has reached that day, and
                ' of the previous month otherwise. With InicioCierre 20 and today the 10th, the
                ' period starts on the 20th of last month.
                If oParametrosComedor.InicioCierre > 0 Then
                    If Now.Day >= oParametrosComedor.InicioCierre Then
                        If oSistemaCFG.motorCC = bdSQL Then
                            auxFecha = Now.Year.ToString & "-" & Format(Now.Month, "00") & "-" & Format(oParametrosComedor.InicioCierre, "00") _
                                       & " " & oParametrosComedor.CorteDia
                            cmd.CommandText = "select sum(cm.cantidad * cm.valor_unitario) as total" & _
                                              " from consumo_persona cp inner join consumo_menu cm on cp.id_consumo = cm.id_consumo where cp.fecha >= convert(smalldatetime,'" & auxFecha & "',102) " & _
                                              " and cp.cancelado = 'N' and id_persona = " & result.idPersona
                        Else
                            ' Other engines get the period start as 'dd/MM/yyyy' plus CorteDia,
                            ' while the bdSQL branch uses 'yyyy-MM-dd' with style 102.
                            auxFecha = Format(oParametrosComedor.InicioCierre, "00") & "/" & Format(Now.Month, "00") & "/" & _
                                       Now.Year.ToString
                            cmd.CommandText = "select sum(cm.cantidad * cm.valor_unitario) as total " & _
                                              "  from consumo_persona cp inner join consumo_menu cm on cp.id_consumo = cm.id_consumo" & _
                                              " where cp.fecha >= '" & auxFecha & " " & oParametrosComedor.CorteDia & "' and cp.cancelado = 'N'" & _
                                              " and id_persona = " & result.idPersona
                        End If

                    Else
                        If oSistemaCFG.motorCC = bdSQL Then
                            auxFecha = Now.AddMonths(-1).Year.ToString & "-" & Format(Now.AddMonths(-1).Month, "00") & "-" & Format(oParametrosComedor.InicioCierre, "00") _
                                       & " " & oParametrosComedor.CorteDia
                            cmd.CommandText = "select sum(cm.cantidad * cm.valor_unitario)  as total " & _
                                              " from consumo_persona cp inner join consumo_menu cm on cp.id_consumo = cm.id_consumo where cp.fecha >= convert(smalldatetime,'" & auxFecha & "',102)" & _
                                              " and cp.cancelado = 'N' and id_persona = " & result.idPersona
                        Else
                            auxFecha = Format(oParametrosComedor.InicioCierre, "00") & "/" & Format(Now.AddMonths(-1).Month, "00") & "/" & _
                                       Now.AddMonths(-1).Year.ToString
                            cmd.CommandText = "select sum(cm.cantidad * cm.valor_unitario) as total " & _
                                              " from consumo_persona cp inner join consumo_menu cm on cp.id_consumo = cm.id_consumo where cp.fecha >= '" & auxFecha & " " & oParametrosComedor.CorteDia & "'" & _
                                              " and cp.cancelado = 'N' and id_persona = " & result.idPersona
                        End If
                    End If

                    ' Sums quantity times unit price over the orders not cancelled since the
                    ' period start. A null sum, which means there are no such orders, counts as 0.
                    rdLector = cmd.ExecuteReader

                    While rdLector.Read
                        If IsDBNull(rdLector("total")) = False Then
                            result.totalConsumido = rdLector("total")
                        Else
                            result.totalConsumido = 0
                        End If
                    End While
                    rdLector.Close()

                    ' A negative balance is floored at 0. For example, TicketComida 5000 with 5600
                    ' consumed gives -600, which is stored as 0.
                    result.saldo = result.TicketComida - result.totalConsumido
                    If result.saldo < 0 Then result.saldo = 0
                End If
            Catch ex As Exception
                pEscribirLog("Error total consumidos desde inicio/cierre mes: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try

            Try
                If result.idPersona > 0 Then
                    ' Relojes and menus are appended to the lists created by Inicializar. Nothing
                    ' is added when no person was found.
                    cmd.CommandText = "select id_reloj from rel_persona_reloj where id_persona = " & result.idPersona
                    rdLector = cmd.ExecuteReader

                    While rdLector.Read
                        result.Relojes.Add(rdLector("id_reloj"))
                    End While
                    rdLector.Close()
                End If
            Catch ex As Exception
                pEscribirLog("Error al buscar comedores de la persona: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try

            Try
                If result.idPersona > 0 Then
                    ' Menus are collected from every dining profile row of the person, not only
                    ' from the profile read above.
                    cmd.CommandText = "select id_menu from rel_persona_comedor_menu where " & _
                                      "id_persona_comedor in (select id_persona_comedor from persona_comedor where id_persona = " & result.idPersona & ")"
                    rdLector = cmd.ExecuteReader

                    While rdLector.Read
                        result.Menus.Add(rdLector("id_menu"))
                    End While
                    rdLector.Close()
                End If
            Catch ex As Exception
                pEscribirLog("Error al buscar menues de la persona: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try

            Try
                ' A presence row counts only when presente is 'S' and fecha_ingreso falls within
                ' the 24 hours before now. Any one such row sets presente.
                fechaDesde = Now.AddDays(-1)
                cmd.CommandText = "SELECT fecha_ingreso, presente " & _
                                    "FROM dato_permanencia WHERE id_persona = " & result.idPersona
                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    If rdLector("presente") = "S" Then
                        If CDate(rdLector("fecha_ingreso")) >= fechaDesde Then
                            result.presente = True
                        End If
                    End If
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error ver persona presente: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPersona")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error persona presente"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo buscarLocal
            End Try
        End If

' Reached in local mode, or from any database stage handler. Fields already set from the database
' are kept unless a local match overwrites them.
buscarLocal:
        If bLeerLocal Then
            pEscribirLog("Buscando persona LOCAL id: " & id & " - tarj: " & tarjeta)
            mensaje = "buscando persona"
            Try
                Dim my_key_array() As String
                Dim auxSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Persona.txt")
                Dim existe As Boolean

                existe = False
                While Not auxSR.EndOfStream
                    ' Persona.txt fields, as fSincronizarDatos writes them: 0 id, 1 nombre, 2
                    ' apellido, 3 tarjeta, 4 legajo, 5 price list, 6 daily consumptions, 7 ticket,
                    ' 8 inhibition time, 9 dining profile id, 10 card used for matching, 11 menus
                    ' per order, 12 control_presente.
                    my_key_array = auxSR.ReadLine().Split(";")

                    If id > 0 And my_key_array(0) = id Then
                        existe = True
                    End If

                    ' A card matches the stored value as it is, or after it is left-padded to ten
                    ' digits by fCompletarDigitosTarjeta. So a stored '12345' matches the card
                    ' text '0000012345'.
                    If tarjeta > 0 And (my_key_array(10) = tarjeta Or fCompletarDigitosTarjeta(my_key_array(10)) = tarjeta) Then
                        existe = True
                    End If

                    ' The first matching line wins and the scan stops. Legajo is not filled from
                    ' the file.
                    If existe Then
                        result.idPersona = my_key_array(0)
                        result.Apynom = my_key_array(2) & ", " & my_key_array(1)
                        result.ConsumosPorDia = my_key_array(6)
                        result.idListaPrecios = my_key_array(5)
                        result.idPersonaComedor = my_key_array(9)
                        result.TicketComida = my_key_array(7)
                        result.TiempoInhibicion = fHoraStrInt(my_key_array(8))
                        result.menusPorConsumo = my_key_array(11)
                        result.control_presente = my_key_array(12)
                        pEscribirLog("OK. Persona: " & result.Apynom)
                        Exit While
                    End If
                End While
                If existe = False Then
                    pEscribirLog("No hubo coincidencia en la base LOCAL")
                End If

                mensaje = "consumo local"
                ' Consumos.txt holds only orders that have not been uploaded yet. Consumidos
                ' counts every pending line for the person regardless of its date, and
                ' UltimoConsumo becomes the latest of them, or 30 days ago when there are none.
                Dim aux As New cConsumo
                Dim ultConsumo As Date
                ultConsumo = Now.AddDays(-30)
                Dim cont As Integer = 0

                ' Balance figures are not kept locally, so totalConsumido is reset to 0.
                result.totalConsumido = 0
                ' When the file does not exist, UltimoConsumo and Consumidos keep their earlier
                ' values.
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Consumos.txt") Then
                    Dim SR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Consumos.txt")
                    While Not SR.EndOfStream
                        my_key_array = SR.ReadLine().Split(";")
                        If result.idPersona = my_key_array(0) Then
                            aux.fecha = CDate(my_key_array(1))
                            cont += 1
                            If aux.fecha > ultConsumo Then
                                ultConsumo = aux.fecha
                            End If
                        End If
                    End While
                    result.UltimoConsumo = ultConsumo
                    result.Consumidos = cont
                    SR.Close()
                End If

                mensaje = "relojes persona"
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\rel_persona_reloj.txt") Then
                    Dim auxRelojSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\rel_persona_reloj.txt")
                    While Not auxRelojSR.EndOfStream
                        my_key_array = auxRelojSR.ReadLine().Split(";")
                        If result.idPersona = my_key_array(0) Then
                            result.Relojes.Add(my_key_array(1))
                        End If
                    End While
                    auxRelojSR.Close()
                End If

                mensaje = "menus persona"
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\persona_comedor_menu.txt") Then
                    Dim auxMenuSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\persona_comedor_menu.txt")

                    While Not auxMenuSR.EndOfStream
                        my_key_array = auxMenuSR.ReadLine.Split(";")
                        ' persona_comedor_menu.txt is keyed by dining profile id, so this match
                        ' depends on the idPersonaComedor read from Persona.txt.
                        If result.idPersonaComedor = my_key_array(0) Then
                            result.Menus.Add(my_key_array(1))
                        End If
                    End While
                    auxMenuSR.Close()
                End If

                auxSR.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                pEscribirLog("se ha producido el error: " & ex.Message & "Rutina fBuscarPersona. Estado: " & mensaje)
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Pads the card text on the right with zeros up to oSistemaCFG.DigitosTarjeta characters, and
    ''' returns text of that length or longer unchanged. With DigitosTarjeta '8', the text '123'
    ''' runs the loop from 3 to 7 and becomes '12300000'.
    ''' </summary>
    Function fFormatearTarjeta(ByVal dato As String) As String
        Dim tope As Integer
        Dim i As Integer

        If dato.Length < oSistemaCFG.DigitosTarjeta Then
            tope = oSistemaCFG.DigitosTarjeta - 1
            For i = dato.Length To tope
                dato = dato & "0"
            Next
        End If

        Return dato
    End Function

    ''' <summary>
    ''' Finds an active menu by its code, from the database or from Menu.txt. idMenu -1 means not
    ''' found. The code is quoted as text in SQL and compared with field 1 locally. If several
    ''' entries match, the last one read wins.
    ''' </summary>
    Function fBuscarMenu(ByVal codigo As Integer, ByVal cnx As OleDbConnection) As cMenu
        Dim result As New cMenu
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand

        result.idMenu = -1
        If bLeerLocal = False Then
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If

                cmd.CommandText = "SELECT * FROM menu WHERE codigo = '" & codigo & "' and fecha_baja is null"

                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    result.idMenu = rdLector("id_menu")
                    result.cantidadPorConsumo = rdLector("cantidad_por_consumo")
                    result.cantidadPorDia = rdLector("cantidad_por_dia")
                    result.descripcion = rdLector("descripcion")
                    result.horaDesde = rdLector("hora_desde")
                    result.horaHasta = rdLector("hora_hasta")
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & cmd.CommandText & ". fBuscarMenu")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            Try
                Dim my_key_array() As String
                Dim auxSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Menu.txt")

                While Not auxSR.EndOfStream
                    my_key_array = auxSR.ReadLine().Split(";")
                    ' Menu.txt fields: 0 id, 1 code, 2 description, 3 quantity per order, 4
                    ' quantity per day, 5 start time and 6 end time.
                    If my_key_array(1) = codigo Then
                        result.idMenu = my_key_array(0)
                        result.cantidadPorConsumo = my_key_array(3)
                        result.cantidadPorDia = my_key_array(4)
                        result.descripcion = my_key_array(2)
                        result.horaDesde = my_key_array(5)
                        result.horaHasta = my_key_array(6)
                    End If
                End While
                auxSR.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                MessageBox.Show("Error: " & ex.Message, "fBuscarMenu", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Same lookup as fBuscarMenu, but by menu id, matched against field 0 of Menu.txt.
    ''' fSincronizarDatos also calls it, to add descriptions to the automatic-menu file.
    ''' </summary>
    Function fBuscarMenuID(ByVal id As Long, ByVal cnx As OleDbConnection) As cMenu
        Dim result As New cMenu
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand

        result.idMenu = -1
        If bLeerLocal = False Then
            pEscribirLog("Buscando menu por id BD")
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If

                cmd.CommandText = "SELECT * FROM menu WHERE id_menu = " & id & " and fecha_baja is null"

                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    result.idMenu = rdLector("id_menu")
                    result.cantidadPorConsumo = rdLector("cantidad_por_consumo")
                    result.cantidadPorDia = rdLector("cantidad_por_dia")
                    result.descripcion = rdLector("descripcion")
                    result.horaDesde = rdLector("hora_desde")
                    result.horaHasta = rdLector("hora_hasta")
                End While
                rdLector.Close()
            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & cmd.CommandText & ". fBuscarMenuID")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            pEscribirLog("Buscando Menu por ID LOCAL")
            Try
                Dim my_key_array() As String
                Dim auxSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Menu.txt")

                While Not auxSR.EndOfStream
                    my_key_array = auxSR.ReadLine().Split(";")
                    If my_key_array(0) = id Then
                        result.idMenu = my_key_array(0)
                        result.cantidadPorConsumo = my_key_array(3)
                        result.cantidadPorDia = my_key_array(4)
                        result.descripcion = my_key_array(2)
                        result.horaDesde = my_key_array(5)
                        result.horaHasta = my_key_array(6)
                    End If
                End While
                auxSR.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                MessageBox.Show("Error: " & ex.Message, "fBuscarMenuID", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Converts 'HH:mm' text to minutes after midnight, taking the hours from characters 1-2 and
    ''' the minutes from characters 4-5. For example, '07:30' gives 7 x 60 + 30 = 450.
    ''' </summary>
    Function fHoraStrInt(ByVal sHora As String) As Integer
        Dim iHora As Integer
        Dim dHoras As Double

        dHoras = CDbl(Mid(sHora, 1, 2))
        iHora = (dHoras * 60) + CDbl(Mid(sHora, 4, 2))

        Return iHora
    End Function

    ''' <summary>
    ''' Reverses fHoraStrInt. 450 gives 450 \ 60 = 7 and 450 Mod 60 = 30, formatted as '07:30'.
    ''' </summary>
    Function fHoraIntStr(ByVal iHora As Integer) As String
        Dim sHora As String

        sHora = Format(iHora \ 60, "00") & ":" & Format(iHora Mod 60, "00")
        Return sHora
    End Function

    ''' <summary>
    ''' Builds an order whose slot 1 is the automatic menu configured for this reloj at the current
    ''' minute, for the person in oPersona. idMenu1 stays -1 when no window covers the current time.
    ''' The result is not passed through Inicializar, so slots 2 to 5 keep ids of 0.
    ''' </summary>
    Function fBuscarConsumoAutomatico(ByVal cnx As OleDbConnection) As cConsumo
        Dim result As New cConsumo
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim HoraDesde As Integer
        Dim horaHasta As Integer

        result.idMenu1 = -1
        ' Current time in minutes, compared with each window inclusively. For example, 12:15 gives
        ' 735, which falls inside '12:00' (720) to '14:00' (840).
        Dim hora As Integer = (Now.Hour * 60) + Now.Minute
        If bLeerLocal = False Then
            pEscribirLog("Buscando consumo automatico BD")
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If

                ' The queries differ only in the null test: 'is null' for bdSQL and 'isnull' for
                ' other engines.
                If oSistemaCFG.motorCC = bdSQL Then
                    cmd.CommandText = "select *  from comedor_menu_automatico where id_reloj  = " & oSistemaCFG.IdReloj & _
                                      " and fecha_baja is null"
                Else
                    cmd.CommandText = "select *  from comedor_menu_automatico where id_reloj  = " & oSistemaCFG.IdReloj & _
                                      " and fecha_baja isnull"
                End If

                rdLector = cmd.ExecuteReader

                ' Every row is checked, and a later matching window overwrites an earlier one.
                ' When windows overlap, the last row read wins.
                While rdLector.Read
                    HoraDesde = fHoraStrInt(rdLector("hora_desde"))
                    horaHasta = fHoraStrInt(rdLector("hora_hasta"))
                    If hora >= HoraDesde And hora <= horaHasta Then
                        result.idMenu1 = rdLector("id_menu")
                        result.cantMenu1 = rdLector("cantidad")
                        ' A null excluding menu leaves menuExcluyente at its default of 0 here.
                        ' The local file stores -1 for the same case.
                        If IsDBNull(rdLector("id_menu_excluyente")) = False Then
                            result.menuExcluyente = rdLector("id_menu_excluyente")
                        End If
                    End If
                End While
                rdLector.Close()
                ' The person comes from the module-level oPersona, so oPersona should hold the
                ' current person before this call.
                result.idPersona = oPersona.idPersona
                result.ApyNom = oPersona.Apynom
            Catch ex As Exception
                pEscribirLog("Se ha producido un error. " & ex.Message & " - CMD: " & cmd.CommandText & ". Rutina fBuscarMenuAutomatico")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            pEscribirLog("Buscando consumo automatico LOCAL")
            Try
                Dim auxSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\comedor_menu_automatico.txt")
                Dim linea() As String

                While Not auxSR.EndOfStream
                    ' comedor_menu_automatico.txt fields: 0 menu id, 1 quantity, 2 start, 3 end, 4
                    ' excluding menu, 5 description. The file is written sorted by start time.
                    linea = auxSR.ReadLine.Split(";")
                    HoraDesde = fHoraStrInt(linea(2))
                    horaHasta = fHoraStrInt(linea(3))

                    If hora >= HoraDesde And hora <= horaHasta Then
                        result.idMenu1 = linea(0)
                        result.cantMenu1 = linea(1)
                        result.menuExcluyente = linea(4)
                    End If
                End While
                auxSR.Close()
                result.idPersona = oPersona.idPersona
                result.ApyNom = oPersona.Apynom
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                MessageBox.Show("Se ha producido un error. " & ex.Message, "Rutina fBuscarMenuAutomatico", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the price of the menu in the person's price list, or 0 when the pair is not found.
    ''' If several rows or lines match, the last one read wins.
    ''' </summary>
    Function fBuscarPrecio(ByVal persona As cPersona, ByVal menu As cMenu, ByVal cnx As OleDbConnection) As Double
        Dim result As Double = 0
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim linea() As String

        If bLeerLocal = False Then
            pEscribirLog("Buscando precio BD")
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If
                ' A person with idListaPrecios -1 finds no row and gets a price of 0.
                cmd.CommandText = "select * from rel_lista_precio_menu where id_menu = " & menu.idMenu &
                                  " and id_lista_precio = " & persona.idListaPrecios

                rdLector = cmd.ExecuteReader
                While rdLector.Read
                    result = rdLector("precio")
                End While

                rdLector.Close()

            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutina fBuscarPrecio")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        If bLeerLocal = True Then
            pEscribirLog("Buscando precio LOCAL")
            Try
                Dim auxSR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Rel_lista_precio_menu.txt")

                While Not auxSR.EndOfStream
                    linea = auxSR.ReadLine.Split(";")
                    ' Rel_lista_precio_menu.txt fields: 0 price list, 1 menu, 2 price.
                    If linea(0) = persona.idListaPrecios And linea(1) = menu.idMenu Then

                        result = linea(2)
                    End If
                End While
                auxSR.Close()
                formPrincipal.lblBDLocal.ForeColor = Color.Green
                formPrincipal.lblBDLocal.Text = "OK - En uso"
                formPrincipal.lblBDLocal.Refresh()
            Catch ex As Exception
                MessageBox.Show("Error: " & ex.Message, "Rutina fBuscarPrecio", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Stores an order and returns its new id. It returns -999 when the order was appended to
    ''' Consumos.txt instead, and -1 when even that write failed. In local mode it goes straight to
    ''' the file. A database failure rolls back and falls through to the file in the same call.
    ''' </summary>
    Function fGrabarConsumo(ByVal consumo As cConsumo, ByVal cnx As OleDbConnection) As Long
        Dim result As Long
        Dim cmd As New OleDbCommand
        Dim rdLector As OleDbDataReader
        Dim oTransaccion As OleDbTransaction = Nothing
        Dim fecha As String

        formPrincipal.lblDato.Text = "Grabando consumo ..."
        formPrincipal.lvConsumo.Items.Add("Grabando Consumo ...")

        ' The date is kept as 'yyyy-MM-dd HH:mm' text and used both in the SQL insert and in the
        ' local line, so seconds are dropped.
        fecha = consumo.fecha.Year & "-" & Format(consumo.fecha.Month, "00") & "-" & Format(consumo.fecha.Day, "00") _
                & " " & Format(consumo.fecha.Hour, "00") & ":" & Format(consumo.fecha.Minute, "00")
        result = -1
        If bLeerLocal = False Then
            pEscribirLog("Grabando consumo BD")
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If
                ' The new id is the current maximum plus one, or 1 when the table is empty. It is
                ' read before the transaction begins.
                cmd.CommandText = "select max(id_consumo) as MAXIMO from consumo_persona"
                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    If IsDBNull(rdLector("maximo")) = False Then
                        result = rdLector("maximo")
                    Else
                        result = 0
                    End If
                End While
                rdLector.Close()
                result += 1

                ' The consumo_persona header row goes in first because every consumo_menu row
                ' below carries the same id_consumo. Header and rows go in one transaction: if an
                ' insert fails, none of them stays, and the whole order goes to the local file.
                oTransaccion = cnx.BeginTransaction()
                cmd.Transaction = oTransaccion
                cmd.CommandText = "insert into consumo_persona (id_consumo,id_persona,fecha, id_reloj) values " &
                                  "(" & result & "," & consumo.idPersona & ",'" & fecha & "'," & oSistemaCFG.IdReloj & ")"
                cmd.ExecuteNonQuery()
                ' Slot 1 is always inserted. Slots 2 to 5 are inserted only when their menu id is
                ' above 0, which excludes the -1 set by cConsumo.Inicializar. Conversion.Str
                ' writes the price with a '.', whatever the system's decimal separator.
                cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " &
                                  " (" & result & "," & consumo.idMenu1 & "," & consumo.cantMenu1 & "," & Conversion.Str(consumo.precioMenu1) & ")"
                cmd.ExecuteNonQuery()
                If consumo.idMenu2 > 0 Then
                    cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & result & "," & consumo.idMenu2 & "," & consumo.cantMenu2 & "," & Conversion.Str(consumo.precioMenu2) & ")"
                    cmd.ExecuteNonQuery()
                End If
                If consumo.idMenu3 > 0 Then
                    cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & result & "," & consumo.idMenu3 & "," & consumo.cantMenu3 & "," & Conversion.Str(consumo.precioMenu3) & ")"
                    cmd.ExecuteNonQuery()
                End If
                If consumo.idMenu4 > 0 Then
                    cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & result & "," & consumo.idMenu4 & "," & consumo.cantMenu4 & "," & Conversion.Str(consumo.precioMenu4) & ")"
                    cmd.ExecuteNonQuery()
                End If
                If consumo.idMenu5 > 0 Then
                    cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & result & "," & consumo.idMenu5 & "," & consumo.cantMenu5 & "," & Conversion.Str(consumo.precioMenu5) & ")"
                    cmd.ExecuteNonQuery()
                End If
                oTransaccion.Commit()

            Catch ex As Exception
                ' Rollback runs only when a transaction was started and the connection is still
                ' open. A failure in the maximum query happens before any transaction exists.
                If oTransaccion IsNot Nothing AndAlso cnx.State = ConnectionState.Open Then oTransaccion.Rollback()
                pEscribirLog("Error en fGrabarConsumo: " & ex.Message)
                pEscribirLog(cmd.CommandText)
                ' Setting bLeerLocal keeps later lookups on the local files until pConectarBD
                ' succeeds again.
                bLeerLocal = True
                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
                GoTo grabarLocal
            End Try
            ' Returning here prevents a successful database write from also being appended to the
            ' local file.
            Return result
        End If

grabarLocal:
        pEscribirLog("Granbando consumo LOCAL")
        Dim str As String = ""
        Try
            ' Opened in append mode, so each offline order adds one line. The lines remain until
            ' fSincronizarDatos uploads them and deletes the file.
            Dim oSW As New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Consumos.txt", True)

            ' Writes the 18 fields that fSincronizarDatos reads back by position: the person, the
            ' date text, then id, quantity and price for each of the five slots, then IdReloj.
            ' Unused slots carry an id of -1 or 0, which the upload skips.
            str = (consumo.idPersona & ";" & fecha & ";" & consumo.idMenu1 & ";" & consumo.cantMenu1 & ";" &
                   consumo.precioMenu1 & ";" & consumo.idMenu2 & ";" & consumo.cantMenu2 & ";" & consumo.precioMenu2 &
                   ";" & consumo.idMenu3 & ";" & consumo.cantMenu3 & ";" & consumo.precioMenu3 & ";" & consumo.idMenu4 &
                   ";" & consumo.cantMenu4 & ";" & consumo.precioMenu4 & ";" & consumo.idMenu5 & ";" & consumo.cantMenu5 &
                   ";" & consumo.precioMenu5 & ";" & oSistemaCFG.IdReloj)
            oSW.WriteLine(str)
            oSW.Close()

            ' -999 tells the caller that the order was stored locally and has no database id yet.
            result = -999
        Catch ex As Exception
            pEscribirLog("Error en fGrabarConsumo escribirLocal: " & ex.Message)
            pEscribirLog(str)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns False and sets menu.controlError to errMenuConsumo when the person has already taken
    ''' at least cantidadPorDia units of the menu since today's CorteDia. The quantity being ordered
    ''' now is not added. For example, cantidadPorDia 2 with 2 units taken gives 2 &gt;= 2, so
    ''' False, while 1 unit taken passes. Local mode and query failures return True.
    ''' </summary>
    Function fControlMenuConsumos(ByVal menu As cMenu, ByVal idPersona As Long, ByVal cnx As OleDbConnection) As Boolean
        Dim result As Boolean
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim cantidadEncontrada As Integer
        Dim mensaje As String

        result = True
        cantidadEncontrada = 0
        mensaje = ""
        If bLeerLocal = False Then
            pEscribirLog("Control menu consumos BD")
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If

                ' The date filter is built the same way as in fBuscarPersona. Here mensaje holds
                ' the date text, not a status.
                If oSistemaCFG.motorCC = bdSQL Then
                    mensaje = Now.Year.ToString & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00") & _
                              " " & oParametrosComedor.CorteDia
                    cmd.CommandText = "select sum(cantidad) as cantidad from consumo_menu  where id_menu = " & _
                                   menu.idMenu & " and id_consumo in ( select id_consumo from consumo_persona" & _
                                   " where id_persona = " & idPersona & _
                                   " and fecha >= convert(smalldatetime,'" & mensaje & "',102) )"
                Else
                    cmd.CommandText = "Select sum(cantidad) As cantidad from consumo_menu  where id_menu = " & _
                                       menu.idMenu & " And id_consumo In ( Select id_consumo from consumo_persona" & _
                                       " where id_persona = " & idPersona & " And fecha >= '" & _
                                       Mid(Now.ToString, 1, 10) & " " & oParametrosComedor.CorteDia & "')"
                End If
                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    ' A null sum, when the person has taken none of this menu, leaves the count at
                    ' 0.
                    If IsDBNull(rdLector("cantidad")) = False Then
                        cantidadEncontrada = rdLector("cantidad")
                    End If

                End While
                rdLector.Close()

                If cantidadEncontrada >= menu.cantidadPorDia Then
                    result = False
                    menu.controlError = errMenuConsumo
                End If

            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutnia fControlMenuConsumos")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Checks the current minute against the menu's inclusive window. With '11:30' to '14:00' (690
    ''' to 840), 14:00 passes, while 14:01 (841) fails and sets errMenuHorario in controlError.
    ''' </summary>
    Function fControlMenuHorario(ByVal menu As cMenu) As Boolean
        Dim result As Boolean
        Dim horaActual As Integer

        result = True
        horaActual = (Now.Hour * 60) + Now.Minute
        If (horaActual >= fHoraStrInt(menu.horaDesde)) And (horaActual <= fHoraStrInt(menu.horaHasta)) Then

        Else
            result = False
            menu.controlError = errMenuHorario
        End If

        Return result
    End Function

    ''' <summary>
    ''' Tells whether one more item fits in the order, using menusPorConsumo of the module-level
    ''' oPersona. With menusPorConsumo 3, item values 0 to 2 give True and 3 gives False. A
    ''' menusPorConsumo of 0 rejects every item.
    ''' </summary>
    Function fControlConsumoMenus(ByVal fPersona As cPersona, ByVal item As Integer) As Boolean
        Dim result As Boolean = False

        If oPersona.menusPorConsumo > item Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Compares every pair of the five slots, skipping slots whose id is not above 0, and returns
    ''' True when any two hold the same menu. For example, id 7 in both slots 1 and 3 gives True. On
    ''' a duplicate, the message goes to the module-level oMenu.controlError.
    ''' </summary>
    Function fControlMenuDuplicado(ByVal Consumo As cConsumo) As Boolean
        Dim Result As Boolean = False

        If Consumo.idMenu1 > 0 Then
            If Consumo.idMenu2 > 0 And Consumo.idMenu1 = Consumo.idMenu2 Then Result = True
            If Consumo.idMenu3 > 0 And Consumo.idMenu1 = Consumo.idMenu3 Then Result = True
            If Consumo.idMenu4 > 0 And Consumo.idMenu1 = Consumo.idMenu4 Then Result = True
            If Consumo.idMenu5 > 0 And Consumo.idMenu1 = Consumo.idMenu5 Then Result = True
        End If
        If Consumo.idMenu2 > 0 Then
            If Consumo.idMenu3 > 0 And Consumo.idMenu2 = Consumo.idMenu3 Then Result = True
            If Consumo.idMenu4 > 0 And Consumo.idMenu2 = Consumo.idMenu4 Then Result = True
            If Consumo.idMenu5 > 0 And Consumo.idMenu2 = Consumo.idMenu5 Then Result = True
        End If
        If Consumo.idMenu3 > 0 Then
            If Consumo.idMenu4 > 0 And Consumo.idMenu3 = Consumo.idMenu4 Then Result = True
            If Consumo.idMenu5 > 0 And Consumo.idMenu3 = Consumo.idMenu5 Then Result = True
        End If
        If Consumo.idMenu4 > 0 Then
            If Consumo.idMenu5 > 0 And Consumo.idMenu4 = Consumo.idMenu5 Then Result = True
        End If

        If Result = True Then oMenu.controlError = errMenuDuplicado
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when the person already has at least one unit of the given menu since today's
    ''' CorteDia. It uses the same sum query as fControlMenuConsumos. Local mode and query failures
    ''' return False.
    ''' </summary>
    Function fControlMenuExcluyente(ByVal idMenu As Long, ByVal idPersona As Long, ByVal cnx As OleDbConnection) As Boolean
        Dim result As Boolean
        Dim rdLector As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim cantidadEncontrada As Integer
        Dim mensaje As String

        result = False
        cantidadEncontrada = 0
        mensaje = ""
        If bLeerLocal = False Then
            pEscribirLog("Control menu excluyente BD")
            Try
                cmd.Connection = cnx
                If cnx.State = ConnectionState.Closed Then
                    cnx.Open()
                End If

                If oSistemaCFG.motorCC = bdSQL Then
                    mensaje = Now.Year.ToString & "-" & Format(Now.Month, "00") & "-" & Format(Now.Day, "00") & _
                              " " & oParametrosComedor.CorteDia
                    cmd.CommandText = "select sum(cantidad) as cantidad from consumo_menu  where id_menu = " & _
                                   idMenu & " and id_consumo in ( select id_consumo from consumo_persona" & _
                                   " where id_persona = " & idPersona & _
                                   " and fecha >= convert(smalldatetime,'" & mensaje & "',102) )"
                Else
                    cmd.CommandText = "Select sum(cantidad) As cantidad from consumo_menu  where id_menu = " & _
                                       idMenu & " And id_consumo In ( Select id_consumo from consumo_persona" & _
                                       " where id_persona = " & idPersona & " And fecha >= '" & _
                                       Mid(Now.ToString, 1, 10) & " " & oParametrosComedor.CorteDia & "')"
                End If
                rdLector = cmd.ExecuteReader

                While rdLector.Read
                    If IsDBNull(rdLector("cantidad")) = False Then
                        cantidadEncontrada = rdLector("cantidad")
                    End If

                End While
                rdLector.Close()

                If cantidadEncontrada >= 1 Then
                    result = True
                End If

            Catch ex As Exception
                pEscribirLog("Error: " & ex.Message & ". CMD: " & cmd.CommandText & ". Rutnia fControlMenuExcluyente")
                bLeerLocal = True

                formPrincipal.lblEstadoBD.Text = "Error de conexion"
                formPrincipal.lblEstadoBD.ForeColor = Color.Red
                formPrincipal.lblEstadoBD.Refresh()
                oSistemaCFG.BDConectada = False
                formPrincipal.Timer2.Enabled = True
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds each local copy from the database, overwriting the file, then uploads pending
    ''' consumptions. A file is opened only once its query has run, so a failed query leaves it as
    ''' it was. Any failure jumps to fin, so later files keep their previous contents and pending
    ''' consumptions stay in their file. Returns True once everything has been done.
    ''' </summary>
    Function fSincronizarDatos(ByVal CNX As Data.OleDb.OleDbConnection) As Boolean
        ' Stays False unless the final step completes, so any jump to fin returns False.
        Dim Result As Boolean
        Dim cmd As New Data.OleDb.OleDbCommand
        Dim dtr As Data.OleDb.OleDbDataReader
        Dim SW As IO.StreamWriter
        Dim aux As Long = -1
        Dim auxMenu As New cMenu
        Dim lectorArchivo As IO.StreamReader = Nothing
        ' Declared outside the Try blocks so the last Catch can roll back the upload of pending
        ' orders.
        Dim oTransaccion As Data.OleDb.OleDbTransaction = Nothing

        pEscribirLog("Sincronizando datos BD & LOCAL")
        formPrincipal.lblDato.Text = "Sincronizando datos locales con BD"
        formPrincipal.lblDato.Refresh()
        Try
            ' If the connection cannot be opened, the sync ends at once with False, before any
            ' file is touched.
            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If
            cmd.Connection = CNX
        Catch ex As Exception
            pEscribirLog("error con la conexion. Error: " & ex.Message & " function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        formPrincipal.lblHelp.Text = "Sincronizando empresas ..."
        formPrincipal.lblHelp.Refresh()
        Try
            cmd.CommandText = "select * from empresa where fecha_baja is null and " & _
                              " id_empresa =  " & oSistemaCFG.idEmpresa
            dtr = cmd.ExecuteReader
            ' The writer is opened only after ExecuteReader succeeds. A query with no rows still
            ' replaces the file with an empty one. After that, the readers that take a single
            ' first line fail and log it, and the line-by-line readers find no match.
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Empresa.txt", False)

            While dtr.Read
                ' This field order is what pBuscarReloj reads from Empresa.txt.
                SW.WriteLine(dtr("id_empresa") & ";" & dtr("razon_social") & ";" & dtr("domicilio") &
                             ";" & dtr("cuit"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo empresa.txt. Error: " & ex.Message & ". function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '-------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando parametros comedor ..."
        formPrincipal.lblHelp.Refresh()
        Try
            cmd.CommandText = "select * from parametro_comedor where " & _
                              "id_empresa =  " & oSistemaCFG.idEmpresa
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Parametro_comedor.txt", False)

            While dtr.Read
                ' The order must match the local indexes in fLeerParametrosComedor, which treats
                ' the last two fields as optional.
                SW.WriteLine(dtr("corte_dia") & ";" & dtr("control_inhibicion_persona") & ";" &
                             dtr("control_horario_persona") & ";" & dtr("control_consumos_persona") & ";" &
                             dtr("control_consumos_menu") & ";" & dtr("control_horario_menu") & ";" &
                             dtr("emision_automatica") & ";" & dtr("control_menus_consumo") & ";" &
                             dtr("control_presente") & ";" & dtr("dia_inicio_cierre"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo parametro_comedor. Error: " & ex.Message & ". function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '-------------------------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando menus automaticos ..."
        formPrincipal.lblHelp.Refresh()
        Try
            ' Rows are sorted by start time. When windows overlap, this order decides which window
            ' wins in fBuscarConsumoAutomatico.
            cmd.CommandText = "select * from comedor_menu_automatico where id_reloj =  " & oSistemaCFG.IdReloj & _
                              " and fecha_baja is null ORDER BY hora_desde"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\comedor_menu_automatico.txt", False)

            While dtr.Read
                ' A null excluding menu is written as -1, the same value cConsumo.Inicializar
                ' uses.
                If IsDBNull(dtr("id_menu_excluyente")) = False Then
                    aux = dtr("id_menu_excluyente")
                Else
                    aux = -1
                End If
                ' The description comes from fBuscarMenuID on oCNX, which falls back to Menu.txt
                ' by itself if its query fails. Menu.txt is rewritten only later in this routine,
                ' so that fallback reads the previous copy.
                auxMenu = fBuscarMenuID(dtr("id_menu"), oCNX)
                SW.WriteLine(dtr("id_menu") & ";" & dtr("cantidad") & ";" & dtr("hora_desde") & ";" & _
                             dtr("hora_hasta") & ";" & aux & ";" & auxMenu.descripcion)
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo parametro_comedor_menu. Error: " & ex.Message & ". function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '-------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando relojes ..."
        formPrincipal.lblHelp.Refresh()
        Try
            ' Only this terminal's reloj is written, as id_reloj;id_empresa;descripcion, the order
            ' pBuscarReloj reads.
            cmd.CommandText = "select * from reloj where fecha_baja is null and " & _
                              " id_reloj = " & oSistemaCFG.IdReloj & " order by id_reloj"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Reloj.txt", False)

            While dtr.Read
                SW.WriteLine(dtr("id_reloj") & ";" & dtr("id_empresa") & ";" & dtr("descripcion"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo reloj.txt. Error: " & ex.Message & ". function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '---------------------------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando menus ..."
        formPrincipal.lblHelp.Refresh()
        Try
            cmd.CommandText = "select * from menu where fecha_baja is null and " & _
                              " id_empresa = " & oSistemaCFG.idEmpresa & " order by id_menu"

            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Menu.txt", False)

            While dtr.Read
                ' The field order matches the Menu.txt indexes used by fBuscarMenu and
                ' fBuscarMenuID.
                SW.WriteLine(dtr("id_menu") & ";" & dtr("codigo") & ";" & dtr("descripcion") & ";" & dtr("cantidad_por_consumo") &
                             ";" & dtr("cantidad_por_dia") & ";" & dtr("hora_desde") & ";" & dtr("hora_hasta"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo menu.txt. Error: " & ex.Message & ". function fSincronizarDatosBD")
            bLeerLocal = True

            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '----------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando listas de precio ..."
        formPrincipal.lblHelp.Refresh()
        Try
            ' The price lists are not filtered by company, unlike the other steps.
            cmd.CommandText = "select * from rel_lista_precio_menu order by id_menu, id_lista_precio"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Rel_lista_precio_menu.txt", False)

            While dtr.Read
                SW.WriteLine(dtr("id_lista_precio") & ";" & dtr("id_menu") & ";" & dtr("precio"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo rel_lista_precio_menu.txt. Error: " & ex.Message & " function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '--------------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando personas ..."
        formPrincipal.lblHelp.Refresh()
        Try
            ' Only people with an active dining profile (pc.fecha_baja is null) are written. The
            ' person's own fecha_baja is not part of this filter, while the database query in
            ' fBuscarPersona does test it.
            cmd.CommandText = "SELECT p.id_persona, p.nombre, p.apellido, p.tarjeta, p.tarjeta_zk, p.legajo, " & _
                              "pc.id_lista_precio, " & _
                              " pc.cantidad_consumo_por_dia, pc.ticket_comida, pc.tiempo_inhibicion, pc.id_persona_comedor, " & _
                              " pc.menu_por_consumo, pc.control_presente" & _
                              " FROM persona p inner join persona_comedor pc  on p.id_persona = pc.id_persona " & _
                              " WHERE " & _
                              "pc.fecha_baja is null and " & _
                              "p.id_empresa = " & oSistemaCFG.idEmpresa & " ORDER BY p.id_persona"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Persona.txt", False)

            While dtr.Read
                ' The field order matches the indexes fBuscarPersona reads from Persona.txt. Field
                ' 3 is tarjeta and field 10 is tarjeta_zk, the one used for matching.
                SW.WriteLine(dtr("id_persona") & ";" & dtr("nombre") & ";" & dtr("apellido") & _
                             ";" & dtr("tarjeta") & ";" & dtr("legajo") & ";" & dtr("id_lista_precio") & _
                             ";" & dtr("cantidad_consumo_por_dia") & ";" & dtr("ticket_comida") & _
                             ";" & dtr("tiempo_inhibicion") & ";" & dtr("id_persona_comedor") & _
                             ";" & dtr("tarjeta_zk") & ";" & dtr("menu_por_consumo") & _
                             ";" & dtr("control_presente"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo persona.txt. Error: " & ex.Message & " cmd: " & cmd.CommandText & ". function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '-------------------------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando huellas ..."
        formPrincipal.lblHelp.Refresh()
        Try
            cmd.CommandText = "select * from huella_persona where id_persona in " & _
                              "(select id_persona from persona where id_empresa = " & oSistemaCFG.idEmpresa & _
                              ") order by id_persona, dedo"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\Huella_persona.txt", False)

            While dtr.Read
                ' The field order matches what fCargarBufferHuellas reads from Huella_persona.txt.
                SW.WriteLine(dtr("id_persona") & ";" & dtr("dedo") & ";" & dtr("huella"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo huella_persona.txt. Error: " & ex.Message & ". Function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '----------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando rel_persona_reloj ..."
        formPrincipal.lblHelp.Refresh()
        Try
            cmd.CommandText = "select * from rel_persona_reloj where id_persona in " & _
                              "(select id_persona from persona where id_empresa = " & oSistemaCFG.idEmpresa & _
                              ") order by id_persona, id_reloj"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\rel_persona_reloj.txt", False)

            While dtr.Read
                SW.WriteLine(dtr("id_persona") & ";" & dtr("id_reloj"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo rel_persona_reloj.txt. Error: " & ex.Message & ". Function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '-----------------------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando persona_comedor_menu ..."
        formPrincipal.lblHelp.Refresh()
        Try
            ' Rows are filtered by the company of the menu, not of the person. Each line is
            ' id_persona_comedor;id_menu.
            cmd.CommandText = "select * from rel_persona_comedor_menu" & _
                              " where id_menu in (select id_menu from menu where id_empresa = " & oSistemaCFG.idEmpresa & _
                              ") order by id_persona_comedor,id_menu"
            dtr = cmd.ExecuteReader
            SW = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\persona_comedor_menu.txt", False)

            While dtr.Read
                SW.WriteLine(dtr("id_persona_comedor") & ";" & dtr("id_menu"))
            End While
            dtr.Close()
            SW.Close()
        Catch ex As Exception
            pEscribirLog("error escribiendo persona_comedor_menu.txt. Error: " & ex.Message & ". Function fSincronizarDatosBD")
            bLeerLocal = True
            formPrincipal.lblEstadoBD.Text = "Error de conexion"
            formPrincipal.lblEstadoBD.ForeColor = Color.Red
            formPrincipal.lblEstadoBD.Refresh()
            oSistemaCFG.BDConectada = False
            formPrincipal.Timer2.Enabled = True
            GoTo fin
        End Try

        '----------------------------------------------------------------------

        formPrincipal.lblHelp.Text = "Sincronizando consumos fuera de linea ..."
        formPrincipal.lblHelp.Refresh()
        Try
            ' Runs only when orders were stored offline. If there are none, the step is skipped
            ' and the sync still succeeds.
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\Consumos.txt") Then
                Dim Archivo As String
                lectorArchivo = New IO.StreamReader(My.Application.Info.DirectoryPath & "\Consumos.txt")
                Dim linea() As String
                Dim ult As Long

                ' All pending lines go in one transaction: if any insert fails, none stays, and
                ' the whole file is uploaded again on the next sync.
                oTransaccion = CNX.BeginTransaction()
                cmd.Transaction = oTransaccion

                While Not lectorArchivo.EndOfStream
                    Archivo = lectorArchivo.ReadLine()
                    linea = Archivo.Split(";")
                    cmd.Connection = CNX

                    If CNX.State = ConnectionState.Closed Then
                        CNX.Open()
                    End If

                    ' The maximum is read inside the transaction, so it includes the ids already
                    ' inserted for earlier lines of the file. Each line gets the next id: with a
                    ' maximum of 40 and three pending lines, they get 41, 42 and 43.
                    cmd.CommandText = "select max(id_consumo) as MAXIMO from consumo_persona"

                    dtr = cmd.ExecuteReader
                    While dtr.Read
                        If IsDBNull(dtr("maximo")) = False Then
                            ult = dtr("maximo")
                        Else
                            ult = 0
                        End If

                    End While
                    dtr.Close()
                    ult = ult + 1
                    ' Field positions follow the line written by fGrabarConsumo. Index 0 is the
                    ' person, 1 the date text and 17 the reloj. Indexes 2-4, 5-7, 8-10, 11-13 and
                    ' 14-16 hold menu, quantity and unit price for slots 1 to 5. The price was
                    ' written in the system's number format; Str gives it back with a '.'.
                    cmd.CommandText = "insert into consumo_persona (id_consumo,id_persona,fecha,id_reloj) values (" & ult & "," &
                                      linea(0) & ",'" & linea(1) & "'," & linea(17) & ")"
                    ' linea(1) is the date text written by fGrabarConsumo, inserted between quotes
                    ' as it is.
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " &
                                      " (" & ult & "," & linea(2) & "," & linea(3) & "," & Str(CDbl(linea(4))) & ")"
                    cmd.ExecuteNonQuery()
                    ' A slot from 2 to 5 is inserted only when its menu id text converts to a
                    ' number above 0, the same rule fGrabarConsumo follows.
                    If linea(5) > 0 Then
                        cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " &
                               " (" & ult & "," & linea(5) & "," & linea(6) & "," & Str(CDbl(linea(7))) & ")"
                        cmd.ExecuteNonQuery()
                    End If
                    If linea(8) > 0 Then
                        cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & ult & "," & linea(8) & "," & linea(9) & "," & Str(CDbl(linea(10))) & ")"
                        cmd.ExecuteNonQuery()
                    End If
                    If linea(11) > 0 Then
                        cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & ult & "," & linea(11) & "," & linea(12) & "," & Str(CDbl(linea(13))) & ")"
                        cmd.ExecuteNonQuery()
                    End If
                    If linea(14) > 0 Then
                        cmd.CommandText = " insert into consumo_menu (id_consumo,id_menu,cantidad,valor_unitario) values " & _
                               " (" & ult & "," & linea(14) & "," & linea(15) & "," & Str(CDbl(linea(16))) & ")"
                        cmd.ExecuteNonQuery()
                    End If
                End While
                oTransaccion.Commit()
                lectorArchivo.Close()
                ' The pending file is removed only after the loop has inserted every line. If any
                ' insert throws, control goes to the Catch below, which undoes the lines already
                ' inserted and closes the file, and the file stays in place.
                IO.File.Delete(My.Application.Info.DirectoryPath & "\Consumos.txt")
            End If

            Dim x As Integer
            For x = 1 To 200
            Next
            formPrincipal.lblHelp.Text = ""
            formPrincipal.lblHelp.Refresh()
            ' Reached only after every file has been rebuilt and the pending file, if there was
            ' one, has been uploaded and deleted.
            Result = True

        Catch ex As Exception
            If oTransaccion IsNot Nothing AndAlso CNX.State = ConnectionState.Open Then oTransaccion.Rollback()
            If lectorArchivo IsNot Nothing Then lectorArchivo.Close()
            pEscribirLog("Error: " & ex.Message & ". CMD= " & cmd.CommandText & ". Rutina fSincronizarDatos")
        End Try
fin:

        Return Result
    End Function

    ''' <summary>
    ''' Appends a line with the current time, the application version and the message to a log file
    ''' named by the current date, one file per day. The date parts in the name are not zero-padded.
    ''' The routine has no handler of its own, so a write error propagates to the caller, including
    ''' from inside the other routines' Catch blocks.
    ''' </summary>
    Sub pEscribirLog(ByVal sMensaje As String)
        Dim unArchivo As String
        Dim oSW As IO.StreamWriter

        unArchivo = My.Application.Info.DirectoryPath & "\Log-comedor-" & Now.Year & "." & Now.Month & "." & Now.Day & ".txt"

        oSW = New IO.StreamWriter(unArchivo, True)
        oSW.WriteLine(Now.ToString & " - v. " & My.Application.Info.Version.ToString & " >> " & sMensaje)
        oSW.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the person's menu list is empty, which means every menu is allowed, or
    ''' when the list contains the id of the module-level oMenu. The loop checks every entry.
    ''' </summary>
    Function fControlMenuPersona(ByVal auxMenu As cMenu, ByVal auxPersona As cPersona) As Boolean
        Dim Result As Boolean = False
        Dim i As Integer

        If auxPersona.Menus.Count > 0 Then
            For i = 0 To auxPersona.Menus.Count - 1
                If oMenu.idMenu = auxPersona.Menus(i) Then
                    Result = True
                End If
            Next
        Else
            Result = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Puts a new line 'persona - menu' at the top of the list, green when estado is True and red
    ''' otherwise, and keeps at most 15 lines. The existing lines are copied into a temporary
    ''' ListView behind the new one, then copied back.
    ''' </summary>
    Sub pAgregarUltimoConsumo(ByVal lista As ListView, ByVal persona As String, ByVal menu As String, ByVal estado As Boolean)
        Dim lvAux As New ListView
        Dim i As Integer
        Dim maxItems As Integer = 15
        Dim item As ListViewItem
        Dim aux As ListViewItem

        Try
            lvAux.Items.Clear()
            ' The new line becomes item 0 of the temporary list, so it shows at the top.
            lvAux.Items.Add(persona & " - " & menu)

            If estado = True Then
                lvAux.Items(0).ForeColor = Color.Green
            Else
                lvAux.Items(0).ForeColor = Color.Red
            End If


            If lista.Items.Count < maxItems Then
                For i = 0 To lista.Items.Count - 1
                    ' New ListViewItem objects are created because an item cannot belong to two
                    ' ListView controls at once.
                    item = New ListViewItem
                    item.Text = lista.Items(i).Text
                    item.ForeColor = lista.Items(i).ForeColor
                    lvAux.Items.Add(item)
                Next
            Else
                For i = 0 To maxItems - 2
                    aux = New ListViewItem
                    aux.Text = lista.Items(i).Text
                    aux.ForeColor = lista.Items(i).ForeColor
                    lvAux.Items.Add(aux)
                Next
            End If

            ' The list is cleared and refilled from the temporary copy, so the new line comes
            ' first, followed by the kept lines in their previous order.
            lista.Items.Clear()

            For i = 0 To lvAux.Items.Count - 1
                Dim item2 As New ListViewItem
                item2.Text = lvAux.Items(i).Text
                item2.ForeColor = lvAux.Items(i).ForeColor
                lista.Items.Add(item2)
            Next
            lista.Refresh()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Left-pads the card text with zeros to ten characters. For example, '12345' runs the loop
    ''' from 5 to 9 and becomes '0000012345'. Text of ten or more characters is returned unchanged.
    ''' </summary>
    Function fCompletarDigitosTarjeta(ByVal tarjeta As String) As String
        Dim result As String = tarjeta
        Dim digitos As Integer

        digitos = 10
        If result.Length < digitos Then
            For i = result.Length To 9
                result = "0" & result
            Next
        End If

        Return result
    End Function

#End Region

End Module
