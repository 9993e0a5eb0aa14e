Imports System.ComponentModel

Namespace CustControl

''' <summary>
''' Represents a custom radio button with customizable colors and styles.
''' </summary>
Class CustRadioButton
    Inherits RadioButton

    ''' <summary>
    ''' Color used when the radio button is checked.
    ''' </summary>
    Private checkedColorField As Color = Color.FromArgb(255, 0, 151, 186)

    ''' <summary>
    ''' Color used when the radio button is unchecked.
    ''' </summary>
    Private unCheckedColorField As Color = Color.FromArgb(255, 32, 81, 95)

    ''' <summary>
    ''' Text color when the radio button is disabled.
    ''' </summary>
    Private disabledForeColorField As Color = Color.FromArgb(255, 100, 119, 123)

    ''' <summary>
    ''' Background color when the radio button is disabled and unchecked.
    ''' </summary>
    Private disabledBackColorField As Color = Color.FromArgb(255, 26, 63, 74)

    ''' <summary>
    ''' Background color when the radio button is disabled and checked.
    ''' </summary>
    Private disabledCheckedBackColorField As Color = Color.FromArgb(255, 14, 105, 127)

    ' Controls the appearance when unchecked. Indicates whether to use a solid background.
    Private uncheckedSolidStyleField As Boolean = False

    ''' <summary>
    ''' Gets or sets the color of the radio button when checked.
    ''' </summary>
    Public Property CheckedColor As Color
        Get
            Return checkedColorField
        End Get
        Set(value As Color)
            checkedColorField = value
            ' Invalidate only queues a repaint, so several property changes in a row produce one
            ' redraw.
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the color of the radio button when unchecked.
    ''' </summary>
    Public Property UnCheckedColor As Color
        Get
            Return unCheckedColorField
        End Get
        Set(value As Color)
            unCheckedColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the text color when the radio button is disabled.
    ''' </summary>
    Public Property DisabledForeColor As Color
        Get
            Return disabledForeColorField
        End Get
        Set(value As Color)
            disabledForeColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the background color when the radio button is disabled and unchecked.
    ''' </summary>
    Public Property DisabledBackColor As Color
        Get
            Return disabledBackColorField
        End Get
        Set(value As Color)
            disabledBackColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the background color when the radio button is disabled and checked.
    ''' </summary>
    Public Property DisabledCheckedBackColor As Color
        Get
            Return disabledCheckedBackColorField
        End Get
        Set(value As Color)
            disabledCheckedBackColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the unchecked state should be displayed as a solid style.
    ''' When false (default), the unchecked state has no background fill (only border).
    ''' When true, the unchecked state shows a solid background color.
    ''' </summary>
    <DefaultValue(False)>
    Public Property UncheckedSolidStyle As Boolean
        Get
            Return uncheckedSolidStyleField
        End Get
        Set(value As Boolean)
            uncheckedSolidStyleField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Initializes a new instance of the CustRadioButton class.
    ''' </summary>
    Public Sub New()
        ' Set a minimum height for better vertical centering and alignment
        MinimumSize = New Size(0, 21)
        ' Add left padding for better spacing between radio button and text
        Padding = New Padding(10, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Custom painting of radio button with customizable colors and styles.
    ''' Draws the radio button based on its checked state and enabled status.
    ''' </summary>
    ''' <param name="pevent">The paint event arguments.</param>
    <DebuggerStepThrough>
    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
        Dim g As Graphics = pevent.Graphics
        ' Anti-aliasing keeps the small circles round; without it the 12 px outline looks jagged.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' These sizes fix the geometry. At Height 21 the outer circle starts at Y 4.5 and the dot
        ' at X 3.5, Y 7.5, so both share the centre (6.5, 10.5).
        Dim radioSize As Single = 12.0F ' Outer circle diameter
        Dim dotSize As Single = 6.0F ' Inner dot diameter

        ' Calculate positions for circles
        Dim outerCircle As New RectangleF()
        outerCircle.X = 0.5F ' Position at left edge
        outerCircle.Y = (Height - radioSize) / 2.0F ' Center vertically
        outerCircle.Width = radioSize
        outerCircle.Height = radioSize

        Dim innerCircle As New RectangleF()
        innerCircle.X = outerCircle.X + (outerCircle.Width - dotSize) / 2.0F ' Center horizontally within outer circle
        ' This uses Height rather than the outer circle, but both centre on Height / 2, so the dot
        ' stays concentric.
        innerCircle.Y = (Height - dotSize) / 2.0F ' Center vertically
        innerCircle.Width = dotSize
        innerCircle.Height = dotSize

        ' Initialize default colors for different states
        Dim bulletColor As Color = checkedColorField ' Color when checked
        Dim borderColor As Color = unCheckedColorField ' Border color when unchecked
        Dim textColor As Color = ForeColor ' Text color

        ' Override colors if control is disabled
        If Not Enabled Then
            ' When disabled, all three colours are replaced: the ring or fill uses
            ' DisabledBackColor when unchecked and DisabledCheckedBackColor when checked.
            textColor = DisabledForeColor
            borderColor = DisabledBackColor
            bulletColor = DisabledCheckedBackColor
        End If

        ' Draw radio button components
        Using pen As New Pen(bulletColor, 1.6F),
            brushBullet = New SolidBrush(bulletColor),
            brushText = New SolidBrush(textColor)

            ' Base painting is not called, so this Clear is the only background fill. It wipes
            ' whatever was drawn before.
            g.Clear(BackColor) ' Clear background

            ' Draw outer circle - fully filled if checked, border only if unchecked
            If Checked Then
                ' Draw border and inner filled circle for checked state
                g.DrawEllipse(pen, outerCircle)
                ' The checked state draws the ring and the dot in the same bullet colour, using
                ' the 1.6 px pen.
                g.FillEllipse(brushBullet, innerCircle)
            Else
                ' Use UncheckedSolidStyle to determine how to draw unchecked state
                If uncheckedSolidStyleField Then
                    ' Solid style: filled circle (backward compatible)
                    Using brushBorder As New SolidBrush(borderColor)
                        g.FillEllipse(brushBorder, outerCircle)
                    End Using
                Else
                    ' Minimal style (default): border only, no fill
                    pen.Color = borderColor
                    g.DrawEllipse(pen, outerCircle)
                End If
            End If

            ' Draw text with vertical centering
            g.DrawString(Text, Font, brushText, radioSize + 6, CSng((Me.Height - TextRenderer.MeasureText(Text, Font).Height) / 2))
        End Using
    End Sub
End Class

End Namespace
