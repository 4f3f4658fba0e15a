''' <summary>
''' Edits two colours, fill and border, each kept as the BackColor of a swatch panel, through four
''' spinners that show red, green, blue and alpha as percentages of 255. SelectedClr marks the
''' swatch the spinners edit. Swatch clicks, Load and the preset buttons choose a swatch and copy
''' its colour into the spinners. The picker, a colour dialog or the spinners themselves write a new
''' colour back to that swatch and raise ColourChanged. AllowSpinEvents is cleared while code sets
''' the spinners, so the shared spinner handler does not rebuild the colour from half-updated
''' values.
''' </summary>
Public Class ColourPanel
    Inherits NovoPanel

    ''' <summary>
    ''' IsFill is True when the swatch being edited is btnFill, judged by its Name.
    ''' </summary>
    Friend Event ColourChanged(ByVal sender As Object, ByVal FillColour As Color, ByVal StrokeColour As Color, ByVal IsFill As Boolean)

    ''' <summary>
    ''' The swatch the spinners edit; it is Nothing until Load, a swatch click or a preset button
    ''' sets it, and handlers that write to it rely on that.
    ''' </summary>
    Private SelectedClr As Panel
    Friend selectedColor As Color
    ''' <summary>
    ''' While False, nmrAlpha_ValueChanged returns at once; handlers clear it around their own
    ''' spinner assignments and set it back to True afterwards.
    ''' </summary>
    Dim AllowSpinEvents As Boolean = True
    Private _ActiveObj As Object

    Public Property FillColour() As Color
        Get
            Return btnFill.BackColor
        End Get
        Set(ByVal Value As Color)
            btnFill.BackColor = Value
            ' If the other swatch is being edited, only the swatch changes and the spinners keep
            ' showing the edited colour; no event is raised either way.
            If SelectedClr IsNot btnFill Then Exit Property

            AllowSpinEvents = False
            selectedColor = Value

            ' Each channel is scaled from 0..255 to a percentage, e.g. R 128 gives 128 / 255 *
            ' 100, about 50.2.
            nmrRed.Value = CDec(((Value.R / 255) * 100))
            nmrGreen.Value = CDec(((Value.G / 255) * 100))
            nmrBlue.Value = CDec(((Value.B / 255) * 100))
            nmrAlpha.Value = CDec(((Value.A / 255) * 100))

            AllowSpinEvents = True
        End Set
    End Property

    Public Property BorderColour() As Color
        Get
            Return btnBorder.BackColor
        End Get
        Set(ByVal Value As Color)
            btnBorder.BackColor = Value
            If SelectedClr IsNot btnBorder Then Exit Property

            AllowSpinEvents = False
            selectedColor = Value

            nmrRed.Value = CDec(((Value.R / 255) * 100))
            nmrGreen.Value = CDec(((Value.G / 255) * 100))
            nmrBlue.Value = CDec(((Value.B / 255) * 100))
            nmrAlpha.Value = CDec(((Value.A / 255) * 100))

            AllowSpinEvents = True
        End Set
    End Property

    Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click
        AllowSpinEvents = False
        SelectedClr = btnFill

        selectedColor = SelectedClr.BackColor

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = CDec(((selectedColor.A / 255) * 100))

        AllowSpinEvents = True
    End Sub

    Private Sub btnBorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorder.Click
        AllowSpinEvents = False
        SelectedClr = btnBorder

        selectedColor = SelectedClr.BackColor

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = CDec(((selectedColor.A / 255) * 100))

        AllowSpinEvents = True
    End Sub

    Private Sub clrPicker_ColourChanged(ByVal sender As System.Object, ByVal newColor As System.Drawing.Color) Handles clrPicker.ColourChanged
        AllowSpinEvents = False

        selectedColor = newColor
        SelectedClr.BackColor = newColor

        ' Raised before the spinners are updated, so listeners get the new colour while the
        ' spinners still show the old one.
        RaiseEvent ColourChanged(Me, FillColour, BorderColour, (SelectedClr.Name = "btnFill"))

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = CDec(((selectedColor.A / 255) * 100))

        AllowSpinEvents = True
    End Sub

    ''' <summary>
    ''' Turns a percentage into a 0..255 channel value; CInt rounds halves to even, so 50 gives
    ''' 127.5, which becomes 128, and 100 gives 255.
    ''' </summary>
    Public Function ConvertPercentTo255(ByVal per As Integer) As Integer
        If per = 0 Then Return 0
        Return CInt(255 * (per / 100))
    End Function

    Private Sub nmrAlpha_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmrAlpha.ValueChanged, nmrRed.ValueChanged, nmrGreen.ValueChanged, nmrBlue.ValueChanged
        If AllowSpinEvents = False Then Exit Sub

        ' FromArgb takes alpha first; the Decimal spinner values are converted to Integer on the
        ' way into ConvertPercentTo255.
        selectedColor = Color.FromArgb(ConvertPercentTo255(nmrAlpha.Value), ConvertPercentTo255(nmrRed.Value), ConvertPercentTo255(nmrGreen.Value), ConvertPercentTo255(nmrBlue.Value))
        ' These writes run with AllowSpinEvents still True, so any spinner whose value changes
        ' calls this handler again, which also raises ColourChanged again.
        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = CDec(((selectedColor.A / 255) * 100))

        SelectedClr.BackColor = selectedColor
        RaiseEvent ColourChanged(Me, FillColour, BorderColour, (SelectedClr.Name = "btnFill"))
    End Sub

    Private Sub ColourPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AllowSpinEvents = False
        SelectedClr = btnFill
        selectedColor = SelectedClr.BackColor

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = CDec(((selectedColor.A / 255) * 100))

        AllowSpinEvents = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim aColorDlg As New ColorDialog
        aColorDlg.FullOpen = True

        ' A cancelled dialog leaves both swatches and the spinners untouched.
        If aColorDlg.ShowDialog(Me) <> DialogResult.OK Then
            aColorDlg.Dispose()
            Exit Sub
        End If

        ' AllowSpinEvents is cleared here, so the assignments do not run nmrAlpha_ValueChanged on
        ' partly updated spinners.
        AllowSpinEvents = False
        nmrRed.Value = CDec(((aColorDlg.Color.R / 255) * 100))
        nmrGreen.Value = CDec(((aColorDlg.Color.G / 255) * 100))
        nmrBlue.Value = CDec(((aColorDlg.Color.B / 255) * 100))
        nmrAlpha.Value = CDec(((aColorDlg.Color.A / 255) * 100))
        AllowSpinEvents = True

        ' The swatch is updated only after the spinners, and the event then carries both current
        ' colours.
        SelectedClr.BackColor = aColorDlg.Color
        selectedColor = aColorDlg.Color
        RaiseEvent ColourChanged(Me, FillColour, BorderColour, (SelectedClr.Name = "btnFill"))
        aColorDlg.Dispose()
    End Sub

    Private Sub nmrAlpha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmrAlpha.LostFocus, nmrRed.LostFocus, nmrGreen.LostFocus, nmrBlue.LostFocus
        ' Any spinner losing focus reapplies all four spinner values and raises ColourChanged,
        ' even when nothing changed.
        nmrAlpha_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Selects the border swatch and drops its alpha to 0 while keeping red, green and blue; the
    ''' direct handler call at the end applies this, since the spinner events were suppressed during
    ''' setup.
    ''' </summary>
    Private Sub btnNoBorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoBorder.Click
        AllowSpinEvents = False
        SelectedClr = btnBorder

        selectedColor = SelectedClr.BackColor

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = 0

        AllowSpinEvents = True
        nmrAlpha_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Same as btnNoFill for the fill swatch: alpha goes to 0 and the colour channels stay.
    ''' </summary>
    Private Sub btnNoFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoFill.Click
        AllowSpinEvents = False
        SelectedClr = btnFill

        selectedColor = SelectedClr.BackColor

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = 0

        AllowSpinEvents = True
        nmrAlpha_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Selects the fill swatch and sets alpha to 50 percent, which ConvertPercentTo255 turns into
    ''' 128.
    ''' </summary>
    Private Sub btn50Fill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn50Fill.Click
        AllowSpinEvents = False
        SelectedClr = btnFill

        selectedColor = SelectedClr.BackColor

        nmrRed.Value = CDec(((selectedColor.R / 255) * 100))
        nmrGreen.Value = CDec(((selectedColor.G / 255) * 100))
        nmrBlue.Value = CDec(((selectedColor.B / 255) * 100))
        nmrAlpha.Value = 50

        AllowSpinEvents = True
        nmrAlpha_ValueChanged(sender, e)
    End Sub
End Class
