' Stand-ins for the host program's themed controls, theme and help provider. They behave as the
' plain Windows Forms controls they derive from.
Imports System.Reflection

Namespace TORTERIO

    Public Class TORTERIO_DataGridView
        Inherits DataGridView
    End Class

    Public Class TORTERIO_ListView
        Inherits ListView
    End Class

    ''' <summary>A button with an arrow part at its right edge that opens SplitMenuStrip; the rest clicks.</summary>
    Public Class SplitButton
        Inherits Button

        Private Const ArrowWidth As Integer = 14
        Public Property SplitMenu As ContextMenu
        Public Property SplitMenuStrip As ContextMenuStrip

        Private m_OnArrow As Boolean

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            m_OnArrow = SplitMenuStrip IsNot Nothing AndAlso e.X >= Width - ArrowWidth
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            If m_OnArrow Then
                m_OnArrow = False
                SplitMenuStrip.Show(Me, 0, Height)
            Else
                MyBase.OnClick(e)
            End If
        End Sub

        Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
            MyBase.OnPaint(pevent)
            Dim x = Width - ArrowWidth
            pevent.Graphics.DrawLine(SystemPens.ControlDark, x, 4, x, Height - 4)
            pevent.Graphics.FillPolygon(If(Enabled, Brushes.Black, Brushes.Gray), New Point() {New Point(x + 3, Height \ 2 - 2), New Point(x + 10, Height \ 2 - 2), New Point(x + 6, Height \ 2 + 2)})
        End Sub
    End Class

    Namespace TORTERIO_Theming
        Public Class Theme
            Public Property AccentColor As Color = Color.SteelBlue
        End Class
        Public Class Theming
            Public Shared Property CurrentTheme As New Theme
        End Class
    End Namespace

    Namespace BLL
        Public Class TORTERIOHelpProvider
            Inherits HelpProvider
            ''' <summary>The host's help files are named after the plug-in's assembly.</summary>
            Public Sub InitializeHelpNamespaceFromType(t As Type)
                HelpNamespace = t.Assembly.GetName().Name & ".chm"
            End Sub
        End Class
    End Namespace
End Namespace
