<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formCFG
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
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbReloj = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.txtBD = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtServer = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtUser = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.cbMotor = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtClave = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnProbar = New DevComponents.DotNetBar.ButtonX()
        Me.btnGrabar = New DevComponents.DotNetBar.ButtonX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnCerrar = New DevComponents.DotNetBar.ButtonX()
        Me.rbUru10 = New System.Windows.Forms.RadioButton()
        Me.rbUru9 = New System.Windows.Forms.RadioButton()
        Me.rbTarjeta = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkImprimirPrecio = New System.Windows.Forms.CheckBox()
        Me.chkImprimirTicket = New System.Windows.Forms.CheckBox()
        Me.chkConsumos = New System.Windows.Forms.CheckBox()
        Me.chkMaximizar = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(68, 303)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 17)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Reloj"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(52, 241)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 17)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Usuario"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(59, 210)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 17)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Server"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 181)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 17)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Base de datos:"
        '
        'cbReloj
        '
        Me.cbReloj.DisplayMember = "Text"
        Me.cbReloj.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbReloj.FormattingEnabled = True
        Me.cbReloj.ItemHeight = 14
        Me.cbReloj.Location = New System.Drawing.Point(129, 297)
        Me.cbReloj.Margin = New System.Windows.Forms.Padding(4)
        Me.cbReloj.Name = "cbReloj"
        Me.cbReloj.Size = New System.Drawing.Size(193, 20)
        Me.cbReloj.TabIndex = 13
        '
        'txtBD
        '
        Me.txtBD.Border.Class = "TextBoxBorder"
        Me.txtBD.Location = New System.Drawing.Point(129, 172)
        Me.txtBD.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBD.Name = "txtBD"
        Me.txtBD.Size = New System.Drawing.Size(195, 22)
        Me.txtBD.TabIndex = 14
        '
        'txtServer
        '
        Me.txtServer.Border.Class = "TextBoxBorder"
        Me.txtServer.Location = New System.Drawing.Point(129, 202)
        Me.txtServer.Margin = New System.Windows.Forms.Padding(4)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(195, 22)
        Me.txtServer.TabIndex = 15
        '
        'txtUser
        '
        Me.txtUser.Border.Class = "TextBoxBorder"
        Me.txtUser.Location = New System.Drawing.Point(129, 233)
        Me.txtUser.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(195, 22)
        Me.txtUser.TabIndex = 16
        '
        'cbMotor
        '
        Me.cbMotor.DisplayMember = "Text"
        Me.cbMotor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbMotor.FormattingEnabled = True
        Me.cbMotor.ItemHeight = 14
        Me.cbMotor.Location = New System.Drawing.Point(129, 140)
        Me.cbMotor.Margin = New System.Windows.Forms.Padding(4)
        Me.cbMotor.Name = "cbMotor"
        Me.cbMotor.Size = New System.Drawing.Size(193, 20)
        Me.cbMotor.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(68, 146)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 17)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Motor"
        '
        'txtClave
        '
        Me.txtClave.Border.Class = "TextBoxBorder"
        Me.txtClave.Location = New System.Drawing.Point(129, 265)
        Me.txtClave.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClave.Name = "txtClave"
        Me.txtClave.Size = New System.Drawing.Size(195, 22)
        Me.txtClave.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(52, 273)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 17)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Clave"
        '
        'btnProbar
        '
        Me.btnProbar.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnProbar.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.btnProbar.Location = New System.Drawing.Point(203, 352)
        Me.btnProbar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnProbar.Name = "btnProbar"
        Me.btnProbar.Size = New System.Drawing.Size(153, 54)
        Me.btnProbar.TabIndex = 21
        Me.btnProbar.Text = "Conectar"
        '
        'btnGrabar
        '
        Me.btnGrabar.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnGrabar.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.btnGrabar.Location = New System.Drawing.Point(27, 352)
        Me.btnGrabar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGrabar.Name = "btnGrabar"
        Me.btnGrabar.Size = New System.Drawing.Size(155, 54)
        Me.btnGrabar.TabIndex = 22
        Me.btnGrabar.Text = "Grabar"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.comedor4
        Me.PictureBox1.Location = New System.Drawing.Point(0, 2)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(552, 102)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'btnCerrar
        '
        Me.btnCerrar.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCerrar.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.btnCerrar.Location = New System.Drawing.Point(385, 352)
        Me.btnCerrar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(153, 54)
        Me.btnCerrar.TabIndex = 24
        Me.btnCerrar.Text = "Cerrar"
        '
        'rbUru10
        '
        Me.rbUru10.AutoSize = True
        Me.rbUru10.Location = New System.Drawing.Point(385, 189)
        Me.rbUru10.Margin = New System.Windows.Forms.Padding(4)
        Me.rbUru10.Name = "rbUru10"
        Me.rbUru10.Size = New System.Drawing.Size(106, 21)
        Me.rbUru10.TabIndex = 27
        Me.rbUru10.TabStop = True
        Me.rbUru10.Text = "URU alg. 10"
        Me.rbUru10.UseVisualStyleBackColor = True
        '
        'rbUru9
        '
        Me.rbUru9.AutoSize = True
        Me.rbUru9.Location = New System.Drawing.Point(385, 166)
        Me.rbUru9.Margin = New System.Windows.Forms.Padding(4)
        Me.rbUru9.Name = "rbUru9"
        Me.rbUru9.Size = New System.Drawing.Size(98, 21)
        Me.rbUru9.TabIndex = 26
        Me.rbUru9.TabStop = True
        Me.rbUru9.Text = "URU alg. 9"
        Me.rbUru9.UseVisualStyleBackColor = True
        '
        'rbTarjeta
        '
        Me.rbTarjeta.AutoSize = True
        Me.rbTarjeta.Location = New System.Drawing.Point(385, 214)
        Me.rbTarjeta.Margin = New System.Windows.Forms.Padding(4)
        Me.rbTarjeta.Name = "rbTarjeta"
        Me.rbTarjeta.Size = New System.Drawing.Size(74, 21)
        Me.rbTarjeta.TabIndex = 28
        Me.rbTarjeta.TabStop = True
        Me.rbTarjeta.Text = "Tarjeta"
        Me.rbTarjeta.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(352, 141)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(185, 17)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Dispositivo de idientificacion"
        '
        'chkImprimirPrecio
        '
        Me.chkImprimirPrecio.AutoSize = True
        Me.chkImprimirPrecio.Location = New System.Drawing.Point(356, 250)
        Me.chkImprimirPrecio.Margin = New System.Windows.Forms.Padding(4)
        Me.chkImprimirPrecio.Name = "chkImprimirPrecio"
        Me.chkImprimirPrecio.Size = New System.Drawing.Size(123, 21)
        Me.chkImprimirPrecio.TabIndex = 30
        Me.chkImprimirPrecio.Text = "Imprimir Precio"
        Me.chkImprimirPrecio.UseVisualStyleBackColor = True
        '
        'chkImprimirTicket
        '
        Me.chkImprimirTicket.AutoSize = True
        Me.chkImprimirTicket.Location = New System.Drawing.Point(356, 274)
        Me.chkImprimirTicket.Margin = New System.Windows.Forms.Padding(4)
        Me.chkImprimirTicket.Name = "chkImprimirTicket"
        Me.chkImprimirTicket.Size = New System.Drawing.Size(121, 21)
        Me.chkImprimirTicket.TabIndex = 31
        Me.chkImprimirTicket.Text = "Imprimir Ticket"
        Me.chkImprimirTicket.UseVisualStyleBackColor = True
        '
        'chkConsumos
        '
        Me.chkConsumos.AutoSize = True
        Me.chkConsumos.Location = New System.Drawing.Point(356, 296)
        Me.chkConsumos.Margin = New System.Windows.Forms.Padding(4)
        Me.chkConsumos.Name = "chkConsumos"
        Me.chkConsumos.Size = New System.Drawing.Size(165, 21)
        Me.chkConsumos.TabIndex = 32
        Me.chkConsumos.Text = "Ver ultmos consumos"
        Me.chkConsumos.UseVisualStyleBackColor = True
        '
        'chkMaximizar
        '
        Me.chkMaximizar.AutoSize = True
        Me.chkMaximizar.Location = New System.Drawing.Point(356, 322)
        Me.chkMaximizar.Margin = New System.Windows.Forms.Padding(4)
        Me.chkMaximizar.Name = "chkMaximizar"
        Me.chkMaximizar.Size = New System.Drawing.Size(181, 21)
        Me.chkMaximizar.TabIndex = 33
        Me.chkMaximizar.Text = "Maximizar area de listas"
        Me.chkMaximizar.UseVisualStyleBackColor = True
        '
        'formCFG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 418)
        Me.Controls.Add(Me.chkMaximizar)
        Me.Controls.Add(Me.chkConsumos)
        Me.Controls.Add(Me.chkImprimirTicket)
        Me.Controls.Add(Me.chkImprimirPrecio)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.rbTarjeta)
        Me.Controls.Add(Me.rbUru10)
        Me.Controls.Add(Me.rbUru9)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnGrabar)
        Me.Controls.Add(Me.btnProbar)
        Me.Controls.Add(Me.txtClave)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbMotor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.txtBD)
        Me.Controls.Add(Me.cbReloj)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "formCFG"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuracion"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbReloj As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents txtBD As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtServer As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtUser As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents cbMotor As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtClave As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnProbar As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnGrabar As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnCerrar As DevComponents.DotNetBar.ButtonX
    Friend WithEvents rbUru10 As System.Windows.Forms.RadioButton
    Friend WithEvents rbUru9 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTarjeta As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkImprimirPrecio As System.Windows.Forms.CheckBox
    Friend WithEvents chkImprimirTicket As System.Windows.Forms.CheckBox
    Friend WithEvents chkConsumos As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaximizar As System.Windows.Forms.CheckBox
End Class
