<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPrincipal
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formPrincipal))
        Me.panelInfo = New System.Windows.Forms.Panel()
        Me.LblInicioCierre = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblPresente = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblItmTicket = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblImprimirPrecio = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblImprimirTicket = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblBDLocal = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblEstadoBD = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblSalir = New System.Windows.Forms.LinkLabel()
        Me.lblDispositivo = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblMenuConsumo = New System.Windows.Forms.Label()
        Me.lblAutomatico = New System.Windows.Forms.Label()
        Me.lblMenuHorario = New System.Windows.Forms.Label()
        Me.lblPersonaConsumo = New System.Windows.Forms.Label()
        Me.lblPersonaHorario = New System.Windows.Forms.Label()
        Me.lblInhibicion = New System.Windows.Forms.Label()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblMotor = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.lblCFG = New System.Windows.Forms.LinkLabel()
        Me.lblReloj = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblBD = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblHora = New System.Windows.Forms.Label()
        Me.lblTarea = New System.Windows.Forms.Label()
        Me.lblImage = New System.Windows.Forms.Label()
        Me.lblImage0 = New System.Windows.Forms.Label()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.lbltemplate1 = New System.Windows.Forms.Label()
        Me.lvConsumo = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtDato = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblDato = New System.Windows.Forms.Label()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.txtTarjeta = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.panelCarta = New System.Windows.Forms.Panel()
        Me.lvCarta = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.lblProducto = New DevComponents.DotNetBar.LabelX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lvUltimosConsumos = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.disURU = New AxZKFPEngXControl.AxZKFPEngX()
        Me.btnFoco = New System.Windows.Forms.Button()
        Me.panelInfo.SuspendLayout()
        Me.panelCarta.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.disURU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panelInfo
        '
        Me.panelInfo.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.panelInfo.Controls.Add(Me.LblInicioCierre)
        Me.panelInfo.Controls.Add(Me.Label21)
        Me.panelInfo.Controls.Add(Me.lblPresente)
        Me.panelInfo.Controls.Add(Me.Label19)
        Me.panelInfo.Controls.Add(Me.lblItmTicket)
        Me.panelInfo.Controls.Add(Me.Label18)
        Me.panelInfo.Controls.Add(Me.lblImprimirPrecio)
        Me.panelInfo.Controls.Add(Me.Label17)
        Me.panelInfo.Controls.Add(Me.lblImprimirTicket)
        Me.panelInfo.Controls.Add(Me.Label16)
        Me.panelInfo.Controls.Add(Me.lblBDLocal)
        Me.panelInfo.Controls.Add(Me.Label15)
        Me.panelInfo.Controls.Add(Me.lblEstadoBD)
        Me.panelInfo.Controls.Add(Me.Label14)
        Me.panelInfo.Controls.Add(Me.lblSalir)
        Me.panelInfo.Controls.Add(Me.lblDispositivo)
        Me.panelInfo.Controls.Add(Me.Label12)
        Me.panelInfo.Controls.Add(Me.lblMenuConsumo)
        Me.panelInfo.Controls.Add(Me.lblAutomatico)
        Me.panelInfo.Controls.Add(Me.lblMenuHorario)
        Me.panelInfo.Controls.Add(Me.lblPersonaConsumo)
        Me.panelInfo.Controls.Add(Me.lblPersonaHorario)
        Me.panelInfo.Controls.Add(Me.lblInhibicion)
        Me.panelInfo.Controls.Add(Me.LabelX2)
        Me.panelInfo.Controls.Add(Me.Label11)
        Me.panelInfo.Controls.Add(Me.Label2)
        Me.panelInfo.Controls.Add(Me.Label6)
        Me.panelInfo.Controls.Add(Me.Label8)
        Me.panelInfo.Controls.Add(Me.Label9)
        Me.panelInfo.Controls.Add(Me.Label10)
        Me.panelInfo.Controls.Add(Me.lblMotor)
        Me.panelInfo.Controls.Add(Me.Label4)
        Me.panelInfo.Controls.Add(Me.LabelX1)
        Me.panelInfo.Controls.Add(Me.lblCFG)
        Me.panelInfo.Controls.Add(Me.lblReloj)
        Me.panelInfo.Controls.Add(Me.Label5)
        Me.panelInfo.Controls.Add(Me.lblUser)
        Me.panelInfo.Controls.Add(Me.Label7)
        Me.panelInfo.Controls.Add(Me.lblServer)
        Me.panelInfo.Controls.Add(Me.Label3)
        Me.panelInfo.Controls.Add(Me.lblBD)
        Me.panelInfo.Controls.Add(Me.Label1)
        Me.panelInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.panelInfo.Location = New System.Drawing.Point(8, 244)
        Me.panelInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.panelInfo.Name = "panelInfo"
        Me.panelInfo.Size = New System.Drawing.Size(292, 388)
        Me.panelInfo.TabIndex = 2
        '
        'LblInicioCierre
        '
        Me.LblInicioCierre.AutoSize = True
        Me.LblInicioCierre.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblInicioCierre.ForeColor = System.Drawing.Color.Green
        Me.LblInicioCierre.Location = New System.Drawing.Point(196, 364)
        Me.LblInicioCierre.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblInicioCierre.Name = "LblInicioCierre"
        Me.LblInicioCierre.Size = New System.Drawing.Size(18, 15)
        Me.LblInicioCierre.TabIndex = 42
        Me.LblInicioCierre.Text = "Si"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(104, 364)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(82, 15)
        Me.Label21.TabIndex = 41
        Me.Label21.Text = "Mostrar saldo"
        '
        'lblPresente
        '
        Me.lblPresente.AutoSize = True
        Me.lblPresente.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPresente.ForeColor = System.Drawing.Color.Green
        Me.lblPresente.Location = New System.Drawing.Point(196, 349)
        Me.lblPresente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPresente.Name = "lblPresente"
        Me.lblPresente.Size = New System.Drawing.Size(18, 15)
        Me.lblPresente.TabIndex = 40
        Me.lblPresente.Text = "Si"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(73, 349)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(114, 15)
        Me.Label19.TabIndex = 39
        Me.Label19.Text = "Control de presente"
        '
        'lblItmTicket
        '
        Me.lblItmTicket.AutoSize = True
        Me.lblItmTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItmTicket.ForeColor = System.Drawing.Color.Green
        Me.lblItmTicket.Location = New System.Drawing.Point(196, 303)
        Me.lblItmTicket.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblItmTicket.Name = "lblItmTicket"
        Me.lblItmTicket.Size = New System.Drawing.Size(82, 15)
        Me.lblItmTicket.TabIndex = 38
        Me.lblItmTicket.Text = "lblItemTickets"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(50, 303)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(141, 15)
        Me.Label18.TabIndex = 37
        Me.Label18.Text = "Control items por Tickets"
        '
        'lblImprimirPrecio
        '
        Me.lblImprimirPrecio.AutoSize = True
        Me.lblImprimirPrecio.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImprimirPrecio.ForeColor = System.Drawing.Color.Green
        Me.lblImprimirPrecio.Location = New System.Drawing.Point(198, 334)
        Me.lblImprimirPrecio.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImprimirPrecio.Name = "lblImprimirPrecio"
        Me.lblImprimirPrecio.Size = New System.Drawing.Size(18, 15)
        Me.lblImprimirPrecio.TabIndex = 36
        Me.lblImprimirPrecio.Text = "Si"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(94, 334)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(91, 15)
        Me.Label17.TabIndex = 35
        Me.Label17.Text = "Imprimir Precio"
        '
        'lblImprimirTicket
        '
        Me.lblImprimirTicket.AutoSize = True
        Me.lblImprimirTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImprimirTicket.ForeColor = System.Drawing.Color.Green
        Me.lblImprimirTicket.Location = New System.Drawing.Point(198, 320)
        Me.lblImprimirTicket.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImprimirTicket.Name = "lblImprimirTicket"
        Me.lblImprimirTicket.Size = New System.Drawing.Size(18, 15)
        Me.lblImprimirTicket.TabIndex = 34
        Me.lblImprimirTicket.Text = "Si"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(94, 320)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 15)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Imprimir Ticket"
        '
        'lblBDLocal
        '
        Me.lblBDLocal.AutoSize = True
        Me.lblBDLocal.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBDLocal.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblBDLocal.Location = New System.Drawing.Point(153, 162)
        Me.lblBDLocal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBDLocal.Name = "lblBDLocal"
        Me.lblBDLocal.Size = New System.Drawing.Size(67, 15)
        Me.lblBDLocal.TabIndex = 32
        Me.lblBDLocal.Text = "lblBDLocal"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(70, 162)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(76, 15)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Base LOCAL"
        '
        'lblEstadoBD
        '
        Me.lblEstadoBD.AutoSize = True
        Me.lblEstadoBD.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstadoBD.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblEstadoBD.Location = New System.Drawing.Point(153, 145)
        Me.lblEstadoBD.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEstadoBD.Name = "lblEstadoBD"
        Me.lblEstadoBD.Size = New System.Drawing.Size(75, 15)
        Me.lblEstadoBD.TabIndex = 30
        Me.lblEstadoBD.Text = "lblEstadoBD"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(82, 145)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 15)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "Estado BD"
        '
        'lblSalir
        '
        Me.lblSalir.AutoSize = True
        Me.lblSalir.BackColor = System.Drawing.Color.Transparent
        Me.lblSalir.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSalir.Location = New System.Drawing.Point(189, 7)
        Me.lblSalir.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSalir.Name = "lblSalir"
        Me.lblSalir.Size = New System.Drawing.Size(36, 17)
        Me.lblSalir.TabIndex = 28
        Me.lblSalir.TabStop = True
        Me.lblSalir.Text = "Salir"
        '
        'lblDispositivo
        '
        Me.lblDispositivo.AutoSize = True
        Me.lblDispositivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDispositivo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblDispositivo.Location = New System.Drawing.Point(153, 129)
        Me.lblDispositivo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDispositivo.Name = "lblDispositivo"
        Me.lblDispositivo.Size = New System.Drawing.Size(38, 15)
        Me.lblDispositivo.TabIndex = 27
        Me.lblDispositivo.Text = "relooj"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(77, 129)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 15)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "Dispositivo"
        '
        'lblMenuConsumo
        '
        Me.lblMenuConsumo.AutoSize = True
        Me.lblMenuConsumo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMenuConsumo.ForeColor = System.Drawing.Color.Green
        Me.lblMenuConsumo.Location = New System.Drawing.Point(198, 287)
        Me.lblMenuConsumo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMenuConsumo.Name = "lblMenuConsumo"
        Me.lblMenuConsumo.Size = New System.Drawing.Size(38, 15)
        Me.lblMenuConsumo.TabIndex = 25
        Me.lblMenuConsumo.Text = "relooj"
        '
        'lblAutomatico
        '
        Me.lblAutomatico.AutoSize = True
        Me.lblAutomatico.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAutomatico.ForeColor = System.Drawing.Color.Green
        Me.lblAutomatico.Location = New System.Drawing.Point(198, 209)
        Me.lblAutomatico.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAutomatico.Name = "lblAutomatico"
        Me.lblAutomatico.Size = New System.Drawing.Size(44, 15)
        Me.lblAutomatico.TabIndex = 24
        Me.lblAutomatico.Text = "cronos"
        '
        'lblMenuHorario
        '
        Me.lblMenuHorario.AutoSize = True
        Me.lblMenuHorario.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMenuHorario.ForeColor = System.Drawing.Color.Green
        Me.lblMenuHorario.Location = New System.Drawing.Point(198, 271)
        Me.lblMenuHorario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMenuHorario.Name = "lblMenuHorario"
        Me.lblMenuHorario.Size = New System.Drawing.Size(38, 15)
        Me.lblMenuHorario.TabIndex = 23
        Me.lblMenuHorario.Text = "relooj"
        '
        'lblPersonaConsumo
        '
        Me.lblPersonaConsumo.AutoSize = True
        Me.lblPersonaConsumo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPersonaConsumo.ForeColor = System.Drawing.Color.Green
        Me.lblPersonaConsumo.Location = New System.Drawing.Point(198, 255)
        Me.lblPersonaConsumo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPersonaConsumo.Name = "lblPersonaConsumo"
        Me.lblPersonaConsumo.Size = New System.Drawing.Size(31, 15)
        Me.lblPersonaConsumo.TabIndex = 22
        Me.lblPersonaConsumo.Text = "user"
        '
        'lblPersonaHorario
        '
        Me.lblPersonaHorario.AutoSize = True
        Me.lblPersonaHorario.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPersonaHorario.ForeColor = System.Drawing.Color.Green
        Me.lblPersonaHorario.Location = New System.Drawing.Point(198, 240)
        Me.lblPersonaHorario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPersonaHorario.Name = "lblPersonaHorario"
        Me.lblPersonaHorario.Size = New System.Drawing.Size(56, 15)
        Me.lblPersonaHorario.TabIndex = 21
        Me.lblPersonaHorario.Text = "localhost"
        '
        'lblInhibicion
        '
        Me.lblInhibicion.AutoSize = True
        Me.lblInhibicion.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInhibicion.ForeColor = System.Drawing.Color.Green
        Me.lblInhibicion.Location = New System.Drawing.Point(198, 224)
        Me.lblInhibicion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInhibicion.Name = "lblInhibicion"
        Me.lblInhibicion.Size = New System.Drawing.Size(44, 15)
        Me.lblInhibicion.TabIndex = 20
        Me.lblInhibicion.Text = "cronos"
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        Me.LabelX2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelX2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX2.Location = New System.Drawing.Point(23, 33)
        Me.LabelX2.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(189, 18)
        Me.LabelX2.TabIndex = 19
        Me.LabelX2.Text = "CONEXION BASE DE DATOS"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(64, 272)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(123, 15)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Control horario menu"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 208)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 15)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Consmo automatico por horario"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(52, 287)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(135, 15)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Control consumo menu"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(36, 256)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(148, 15)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Control consumo persona"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(51, 240)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(136, 15)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Control horario persona"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(15, 224)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(169, 15)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Control Inhibicion de pesonas"
        '
        'lblMotor
        '
        Me.lblMotor.AutoSize = True
        Me.lblMotor.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMotor.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblMotor.Location = New System.Drawing.Point(153, 53)
        Me.lblMotor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMotor.Name = "lblMotor"
        Me.lblMotor.Size = New System.Drawing.Size(44, 15)
        Me.lblMotor.TabIndex = 12
        Me.lblMotor.Text = "cronos"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(43, 53)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 15)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Motor Base Datos"
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        Me.LabelX1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelX1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX1.Location = New System.Drawing.Point(26, 188)
        Me.LabelX1.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(204, 18)
        Me.LabelX1.TabIndex = 3
        Me.LabelX1.Text = "PARAMETROS DEL COMEDOR"
        '
        'lblCFG
        '
        Me.lblCFG.AutoSize = True
        Me.lblCFG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCFG.Location = New System.Drawing.Point(19, 7)
        Me.lblCFG.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCFG.Name = "lblCFG"
        Me.lblCFG.Size = New System.Drawing.Size(74, 17)
        Me.lblCFG.TabIndex = 10
        Me.lblCFG.TabStop = True
        Me.lblCFG.Text = "Configurar"
        '
        'lblReloj
        '
        Me.lblReloj.AutoSize = True
        Me.lblReloj.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReloj.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblReloj.Location = New System.Drawing.Point(153, 114)
        Me.lblReloj.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReloj.Name = "lblReloj"
        Me.lblReloj.Size = New System.Drawing.Size(38, 15)
        Me.lblReloj.TabIndex = 9
        Me.lblReloj.Text = "relooj"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(111, 114)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 15)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Reloj"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUser.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblUser.Location = New System.Drawing.Point(153, 98)
        Me.lblUser.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(31, 15)
        Me.lblUser.TabIndex = 7
        Me.lblUser.Text = "user"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(97, 98)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Usuario"
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServer.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblServer.Location = New System.Drawing.Point(153, 83)
        Me.lblServer.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(56, 15)
        Me.lblServer.TabIndex = 5
        Me.lblServer.Text = "localhost"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(103, 83)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Server"
        '
        'lblBD
        '
        Me.lblBD.AutoSize = True
        Me.lblBD.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBD.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblBD.Location = New System.Drawing.Point(153, 68)
        Me.lblBD.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBD.Name = "lblBD"
        Me.lblBD.Size = New System.Drawing.Size(44, 15)
        Me.lblBD.TabIndex = 3
        Me.lblBD.Text = "cronos"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(60, 68)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Base de datos:"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 30000
        '
        'lblHora
        '
        Me.lblHora.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHora.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblHora.Location = New System.Drawing.Point(52, 21)
        Me.lblHora.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHora.Name = "lblHora"
        Me.lblHora.Size = New System.Drawing.Size(997, 32)
        Me.lblHora.TabIndex = 2
        Me.lblHora.Text = "Label2"
        Me.lblHora.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTarea
        '
        Me.lblTarea.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarea.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblTarea.Location = New System.Drawing.Point(36, 49)
        Me.lblTarea.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTarea.Name = "lblTarea"
        Me.lblTarea.Size = New System.Drawing.Size(1055, 31)
        Me.lblTarea.TabIndex = 3
        Me.lblTarea.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblImage
        '
        Me.lblImage.BackColor = System.Drawing.Color.White
        Me.lblImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImage.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblImage.Location = New System.Drawing.Point(591, 261)
        Me.lblImage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImage.Name = "lblImage"
        Me.lblImage.Size = New System.Drawing.Size(236, 276)
        Me.lblImage.TabIndex = 16
        '
        'lblImage0
        '
        Me.lblImage0.BackColor = System.Drawing.Color.Maroon
        Me.lblImage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImage0.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblImage0.Location = New System.Drawing.Point(591, 261)
        Me.lblImage0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImage0.Name = "lblImage0"
        Me.lblImage0.Size = New System.Drawing.Size(236, 276)
        Me.lblImage0.TabIndex = 17
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(616, 556)
        Me.lblTemplate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(81, 17)
        Me.lblTemplate.TabIndex = 18
        Me.lblTemplate.Text = "lblTemplate"
        Me.lblTemplate.Visible = False
        '
        'lbltemplate1
        '
        Me.lbltemplate1.AutoSize = True
        Me.lbltemplate1.Location = New System.Drawing.Point(616, 572)
        Me.lbltemplate1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbltemplate1.Name = "lbltemplate1"
        Me.lbltemplate1.Size = New System.Drawing.Size(89, 17)
        Me.lbltemplate1.TabIndex = 19
        Me.lbltemplate1.Text = "lblTemplate1"
        Me.lbltemplate1.Visible = False
        '
        'lvConsumo
        '
        Me.lvConsumo.Border.Class = "ListViewBorder"
        Me.lvConsumo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvConsumo.FullRowSelect = True
        Me.lvConsumo.Location = New System.Drawing.Point(11, 6)
        Me.lvConsumo.Margin = New System.Windows.Forms.Padding(4)
        Me.lvConsumo.Name = "lvConsumo"
        Me.lvConsumo.Size = New System.Drawing.Size(280, 376)
        Me.lvConsumo.TabIndex = 1
        Me.lvConsumo.UseCompatibleStateImageBehavior = False
        Me.lvConsumo.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "CONSUMO ACTUAL"
        Me.ColumnHeader1.Width = 200
        '
        'txtDato
        '
        Me.txtDato.Border.Class = "TextBoxBorder"
        Me.txtDato.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDato.Location = New System.Drawing.Point(740, 84)
        Me.txtDato.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDato.Name = "txtDato"
        Me.txtDato.Size = New System.Drawing.Size(111, 57)
        Me.txtDato.TabIndex = 23
        Me.txtDato.Visible = False
        '
        'lblDato
        '
        Me.lblDato.AutoSize = True
        Me.lblDato.BackColor = System.Drawing.Color.Transparent
        Me.lblDato.Font = New System.Drawing.Font("Microsoft Sans Serif", 32.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDato.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblDato.Location = New System.Drawing.Point(68, 80)
        Me.lblDato.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDato.Name = "lblDato"
        Me.lblDato.Size = New System.Drawing.Size(565, 63)
        Me.lblDato.TabIndex = 24
        Me.lblDato.Text = "Ingrese codigo menu:"
        Me.lblDato.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblHelp
        '
        Me.lblHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblHelp.Location = New System.Drawing.Point(162, 150)
        Me.lblHelp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(688, 25)
        Me.lblHelp.TabIndex = 25
        Me.lblHelp.Text = "(ENTER) confirma   (-) cancela pedido"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblHelp.Visible = False
        '
        'txtTarjeta
        '
        Me.txtTarjeta.Border.Class = "TextBoxBorder"
        Me.txtTarjeta.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTarjeta.Location = New System.Drawing.Point(533, 149)
        Me.txtTarjeta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTarjeta.Name = "txtTarjeta"
        Me.txtTarjeta.Size = New System.Drawing.Size(317, 38)
        Me.txtTarjeta.TabIndex = 26
        Me.txtTarjeta.Visible = False
        '
        'panelCarta
        '
        Me.panelCarta.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.panelCarta.Controls.Add(Me.lvCarta)
        Me.panelCarta.Cursor = System.Windows.Forms.Cursors.Default
        Me.panelCarta.Location = New System.Drawing.Point(309, 244)
        Me.panelCarta.Margin = New System.Windows.Forms.Padding(4)
        Me.panelCarta.Name = "panelCarta"
        Me.panelCarta.Size = New System.Drawing.Size(271, 388)
        Me.panelCarta.TabIndex = 27
        '
        'lvCarta
        '
        Me.lvCarta.Border.Class = "ListViewBorder"
        Me.lvCarta.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvCarta.DisabledForeColor = System.Drawing.Color.Black
        Me.lvCarta.FullRowSelect = True
        Me.lvCarta.Location = New System.Drawing.Point(8, 6)
        Me.lvCarta.Margin = New System.Windows.Forms.Padding(4)
        Me.lvCarta.Name = "lvCarta"
        Me.lvCarta.Size = New System.Drawing.Size(259, 376)
        Me.lvCarta.TabIndex = 2
        Me.lvCarta.UseCompatibleStateImageBehavior = False
        Me.lvCarta.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "CARTA"
        Me.ColumnHeader2.Width = 180
        '
        'Timer2
        '
        Me.Timer2.Interval = 180000
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 1000
        '
        'lblProducto
        '
        Me.lblProducto.AutoSize = True
        Me.lblProducto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProducto.Location = New System.Drawing.Point(594, 239)
        Me.lblProducto.Margin = New System.Windows.Forms.Padding(4)
        Me.lblProducto.Name = "lblProducto"
        Me.lblProducto.Size = New System.Drawing.Size(90, 18)
        Me.lblProducto.TabIndex = 29
        Me.lblProducto.Text = "ComedorPC v."
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1.Controls.Add(Me.lvConsumo)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Location = New System.Drawing.Point(835, 244)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(300, 388)
        Me.Panel1.TabIndex = 30
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel2.Controls.Add(Me.lvUltimosConsumos)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.Location = New System.Drawing.Point(1151, 244)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(388, 388)
        Me.Panel2.TabIndex = 31
        '
        'lvUltimosConsumos
        '
        Me.lvUltimosConsumos.Border.Class = "ListViewBorder"
        Me.lvUltimosConsumos.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvUltimosConsumos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvUltimosConsumos.FullRowSelect = True
        Me.lvUltimosConsumos.Location = New System.Drawing.Point(12, 6)
        Me.lvUltimosConsumos.Margin = New System.Windows.Forms.Padding(4)
        Me.lvUltimosConsumos.Name = "lvUltimosConsumos"
        Me.lvUltimosConsumos.Size = New System.Drawing.Size(367, 376)
        Me.lvUltimosConsumos.TabIndex = 1
        Me.lvUltimosConsumos.UseCompatibleStateImageBehavior = False
        Me.lvUltimosConsumos.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "ULTIMOS CONSUMOS"
        Me.ColumnHeader3.Width = 270
        '
        'disURU
        '
        Me.disURU.Enabled = True
        Me.disURU.Location = New System.Drawing.Point(554, 457)
        Me.disURU.Margin = New System.Windows.Forms.Padding(4)
        Me.disURU.Name = "disURU"
        Me.disURU.OcxState = CType(resources.GetObject("disURU.OcxState"), System.Windows.Forms.AxHost.State)
        Me.disURU.Size = New System.Drawing.Size(42, 24)
        Me.disURU.TabIndex = 32
        '
        'btnFoco
        '
        Me.btnFoco.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFoco.Location = New System.Drawing.Point(583, 596)
        Me.btnFoco.Name = "btnFoco"
        Me.btnFoco.Size = New System.Drawing.Size(1, 17)
        Me.btnFoco.TabIndex = 1
        Me.btnFoco.Text = "."
        Me.btnFoco.UseVisualStyleBackColor = True
        '
        'formPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1553, 639)
        Me.Controls.Add(Me.btnFoco)
        Me.Controls.Add(Me.disURU)
        Me.Controls.Add(Me.lblImage0)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblProducto)
        Me.Controls.Add(Me.panelCarta)
        Me.Controls.Add(Me.txtTarjeta)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.lblDato)
        Me.Controls.Add(Me.lbltemplate1)
        Me.Controls.Add(Me.lblTemplate)
        Me.Controls.Add(Me.lblImage)
        Me.Controls.Add(Me.lblTarea)
        Me.Controls.Add(Me.lblHora)
        Me.Controls.Add(Me.panelInfo)
        Me.Controls.Add(Me.txtDato)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(300, 100)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "formPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Comensal Cronos Control"
        Me.panelInfo.ResumeLayout(False)
        Me.panelInfo.PerformLayout()
        Me.panelCarta.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.disURU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panelInfo As System.Windows.Forms.Panel
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblBD As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblReloj As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblCFG As System.Windows.Forms.LinkLabel
    Friend WithEvents lblHora As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblMotor As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblMenuConsumo As System.Windows.Forms.Label
    Friend WithEvents lblAutomatico As System.Windows.Forms.Label
    Friend WithEvents lblMenuHorario As System.Windows.Forms.Label
    Friend WithEvents lblPersonaConsumo As System.Windows.Forms.Label
    Friend WithEvents lblPersonaHorario As System.Windows.Forms.Label
    Friend WithEvents lblInhibicion As System.Windows.Forms.Label
    Friend WithEvents lblTarea As System.Windows.Forms.Label
    Friend WithEvents lblDispositivo As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblImage As System.Windows.Forms.Label
    Friend WithEvents lblImage0 As System.Windows.Forms.Label
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents lbltemplate1 As System.Windows.Forms.Label
    Friend WithEvents lblSalir As System.Windows.Forms.LinkLabel
    Friend WithEvents lvConsumo As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents txtDato As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblDato As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents lblEstadoBD As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtTarjeta As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents panelCarta As System.Windows.Forms.Panel
    Friend WithEvents lvCarta As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents lblBDLocal As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents lblProducto As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblImprimirPrecio As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblImprimirTicket As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lvUltimosConsumos As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents disURU As AxZKFPEngXControl.AxZKFPEngX
    Friend WithEvents lblItmTicket As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnFoco As System.Windows.Forms.Button
    Friend WithEvents LblInicioCierre As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblPresente As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label

End Class
