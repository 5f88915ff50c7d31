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

    ''' <summary>
    ''' Los formularios lo dejan en DrawMode OwnerDrawFixed: el control dibuja sus items.
    ''' </summary>
    Public Class ComboBoxEx
        Inherits System.Windows.Forms.ComboBox

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                System.Windows.Forms.TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor,
                                                           System.Windows.Forms.TextFormatFlags.Left Or System.Windows.Forms.TextFormatFlags.VerticalCenter)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

End Namespace
