' Sustituto de los controles de DevComponents DotNetBar, biblioteca comercial de controles que
' ningun registro de paquetes sirve. Cada control es una subclase delgada del control de Windows
' Forms que extiende, con solo los miembros que usan los formularios, y se comporta como su base.
Namespace Global.DevComponents.DotNetBar

    Public Enum eButtonColor
        OrangeWithBackground = 3
    End Enum

    Public Class ButtonX
        Inherits System.Windows.Forms.Button

        Public Property ColorTable As eButtonColor
    End Class

    Public Class LabelX
        Inherits System.Windows.Forms.Label
    End Class

    ''' <summary>
    ''' Estilo del borde de un control; los formularios solo le asignan el nombre de la clase.
    ''' </summary>
    Public Class cEstiloBorde
        Public Property [Class] As String
    End Class

End Namespace

Namespace Global.DevComponents.DotNetBar.Controls

    Public Class TextBoxX
        Inherits System.Windows.Forms.TextBox

        Public ReadOnly Property Border As New cEstiloBorde
    End Class

    Public Class ListViewEx
        Inherits System.Windows.Forms.ListView

        Public ReadOnly Property Border As New cEstiloBorde
        Public Property DisabledForeColor As System.Drawing.Color
    End Class

    Public Class ComboBoxEx
        Inherits System.Windows.Forms.ComboBox
    End Class

End Namespace
