' Stand-in for the DevComponents DotNetBar UI library: the controls that velvoTor's window uses,
' built on plain Windows Forms controls, with only the members that the window sets or reads.
Namespace DevComponents.DotNetBar
    Public Enum eCornerType
        Square
    End Enum
    Public Enum eDotNetBarStyle
        StyleManagerControlled
    End Enum
    Public Enum eColorSchemePart
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum
    Public Enum eBorderType
        SingleLine
    End Enum
    Public Enum eButtonColor
        OrangeWithBackground
    End Enum
    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum

    Public Class BackgroundSettings
        Public Property CornerType As eCornerType
    End Class

    Public Class SchemeColor
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    Public Class PanelStyle
        Public Property Alignment As StringAlignment
        Public ReadOnly Property BackColor1 As New SchemeColor
        Public ReadOnly Property BackColor2 As New SchemeColor
        Public ReadOnly Property BorderColor As New SchemeColor
        Public ReadOnly Property ForeColor As New SchemeColor
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
    End Class

    ''' <summary>
    ''' OfficeForm here is a plain Windows Forms Form, without the Office-style caption and theming
    ''' that DotNetBar's OfficeForm draws.
    ''' </summary>
    Public Class OfficeForm
        Inherits Form
    End Class

    Public Class LabelX
        Inherits Label
        Public ReadOnly Property BackgroundStyle As New BackgroundSettings
        ''' <summary>
        ''' Symbol and SymbolSize are only stored in this stub, while DotNetBar's LabelX draws the
        ''' named symbol beside its text.
        ''' </summary>
        Public Property Symbol As String
        Public Property SymbolSize As Single
    End Class

    ''' <summary>A panel that draws its Text in the middle, as the window's title bar.</summary>
    Public Class PanelEx
        Inherits Panel
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DisabledBackColor As Color
        Public ReadOnly Property Style As New PanelStyle

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        ''' <summary>
        ''' Only the Text is painted, in ForeColor. The Style colours, gradient angle and border are
        ''' stored but never drawn in this stub, unlike DotNetBar, which paints the panel from them.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using format As New StringFormat With {.Alignment = Style.Alignment, .LineAlignment = StringAlignment.Center},
                  brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(Text, Font, brush, ClientRectangle, format)
            End Using
        End Sub
    End Class

    Public Class ButtonX
        Inherits Button
        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
    End Class
End Namespace

Namespace DevComponents.DotNetBar.Controls
    ''' <summary>
    ''' A check box that raises CheckValueChanged when it is checked or unchecked. With the
    ''' RadioButton style, checking it unchecks its RadioButton siblings, and a click leaves it on.
    ''' </summary>
    Public Class CheckBoxX
        Inherits CheckBox
        Public Event CheckValueChanged As EventHandler
        Public Property CheckValue As Object
        Public Property Style As eDotNetBarStyle
        Public Property CheckBoxStyle As eCheckBoxStyle
        Public ReadOnly Property BackgroundStyle As New BackgroundSettings

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            If Checked AndAlso CheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Parent IsNot Nothing Then
                For Each sibling In Parent.Controls.OfType(Of CheckBoxX)()
                    If sibling IsNot Me AndAlso sibling.CheckBoxStyle = eCheckBoxStyle.RadioButton Then sibling.Checked = False
                Next
            End If
            RaiseEvent CheckValueChanged(Me, e)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            If CheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Checked Then Return
            MyBase.OnClick(e)
        End Sub
    End Class

    ''' <summary>A progress bar that draws its Text, such as "38%", on the bar when TextVisible.</summary>
    Public Class ProgressBarX
        Inherits ProgressBar
        Public ReadOnly Property BackgroundStyle As New BackgroundSettings
        Public Property TextVisible As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim done As New Rectangle(0, 0, CInt(Width * Value / Math.Max(Maximum, 1)), Height)
            e.Graphics.FillRectangle(SystemBrushes.Control, ClientRectangle)
            e.Graphics.FillRectangle(SystemBrushes.Highlight, done)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            If TextVisible Then TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, SystemColors.ControlText,
                                                       TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub
    End Class
End Namespace
