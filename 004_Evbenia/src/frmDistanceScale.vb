' A dialog that turns a drawn line into a drawing scale: lbLength holds the line's length, and the
' user types the real distance it represents and picks a metric or imperial unit. btnOk only
' validates and closes with OK, while SetScale computes the ratio, installs it as a custom unit on
' the main view's document, reassigns the markup bounds and syncs the ruler. loadUnits fills the
' unit list and preselects cUnits.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.Diagram.WinForm
Imports Nevron.UI
Imports Nevron.UI.WinForm.Controls


Public Class frmDistanceScale
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Unit to preselect when the list is filled; it is matched with Equals, and when nothing
    ''' matches the first entry is chosen.
    ''' </summary>
    Public cUnits As NMeasurementUnit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If IsNumeric(tbDistance.Text) Then
            ' Accepts a distance above 0 up to and including 1000.
            If CDbl(tbDistance.Text) > 0 And CDbl(tbDistance.Text) <= 1000 Then
                If cmboUnits.SelectedItem IsNot Nothing Then
                    ' Only reached when the text, the range and the unit all pass; any failure
                    ' shows a message and leaves the dialog open.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    MsgBox("Please select a measurement unit", MsgBoxStyle.Exclamation)
                End If
            Else
                MsgBox("Invalid Number value be greater than 0 and less than 1000", MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Invalid Number", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Public Sub SetScale()
        Dim scale As Double
        Dim newUnit As NDrawingScalePreset
        If IsNumeric(tbDistance.Text) Then
            If CDbl(tbDistance.Text) > 0 Then
                Dim linelength As Double
                Dim docLength As Double
                ' Example: lbLength "200" and distance "50" give scale = 1 / (50 / 200) = 4 and
                ' _CurrentScaleFactor = 0.25.
                linelength = CDbl(lbLength.Text)
                ' The typed distance is converted through Single before being held as a Double.
                docLength = CSng(tbDistance.Text)
                scale = 1 / (docLength / linelength)
                _CurrentScaleFactor = docLength / linelength
                newUnit = New NDrawingScalePreset("Custom", mainFrm.pnlView.NDrawingDocument1.MeasurementUnit, DirectCast(cmboUnits.SelectedItem, NovoMeasurementUnit).Unit, scale)

                ' APPLY NEW FACTOR!!
                Dim markupLayer As NLayer = mainFrm.pnlView.drawDocument.Layers.GetChildAt(1)
                Dim pdf As NModel
                ' Assigns each child of layer index 1 its own Bounds, then refreshes the view.
                For Each pdf In markupLayer.Children(Nothing)
                    pdf.Bounds = pdf.Bounds
                Next
                mainFrm.pnlView.Refresh()
            End If
        End If


        ' A zero document width shows the message and leaves the dialog open; otherwise the custom
        ' unit is set with view refresh locked, the markup layer is reset and the horizontal ruler
        ' is resynchronised before closing.
        If mainFrm.pnlView.NDrawingDocument1.Width <> 0 Then
            mainFrm.pnlView.DrawingView.LockRefresh = True
            mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit = newUnit._MeasurementUnit

            mainFrm.pnlView.DrawingView.LockRefresh = False
            mainFrm.pnlView.SetMarkupLayer()
            mainFrm.pnlView.DrawingView.HorizontalRuler.SynchronizeMeasurmentUnit()
            Me.Close()
        Else
            MsgBox("Set document size to large", MsgBoxStyle.Critical)
        End If


    End Sub
    Private Sub DistanceScale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MetricSystem As New NDrawingScaleSystemPreset
        Dim scale As New NDrawingScalePreset

        loadUnits(True)
    End Sub

    Public Sub loadUnits(ByVal metric As Boolean)
        cmboUnits.Items.Clear()
        Dim i, SelectedIndex As Integer
        SelectedIndex = 0
        i = 0
        If metric Then

            ' When several units equal cUnits, the index of the last match wins.
            For Each unit As NMeasurementUnit In NDrawingScaleSystemPreset.MetricUnits
                If unit.Equals(cUnits) Then SelectedIndex = i

                cmboUnits.Items.Add(New NovoMeasurementUnit(unit))

                i += 1
            Next
        Else
            For Each unit As NMeasurementUnit In NDrawingScaleSystemPreset.ImperialUnits
                If unit.Equals(cUnits) Then SelectedIndex = i

                cmboUnits.Items.Add(New NovoMeasurementUnit(unit))

                i += 1
            Next
        End If

        cmboUnits.SelectedIndex = SelectedIndex
    End Sub
    ''' <summary>
    ''' Writes the line length that SetScale later reads back from lbLength with CDbl.
    ''' </summary>
    Private Sub setDistance(ByVal Distance As Single)
        lbLength.Text = Distance.ToString
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on unchecking as well as on checking, so switching radios can run both
    ''' handlers.
    ''' </summary>
    Private Sub radImperial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImperial.CheckedChanged
        loadUnits(False)
    End Sub

    Private Sub radMetric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMetric.CheckedChanged
        loadUnits(True)
    End Sub

    Private Sub cmboUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboUnits.SelectedIndexChanged
    End Sub

End Class
''' <summary>
''' Wraps an NMeasurementUnit so the combo shows its name, spelling "Meter" as "Metre", while
''' SetScale recovers the unit through Unit.
''' </summary>
Public Class NovoMeasurementUnit
    Private _unit As Nevron.GraphicsCore.NMeasurementUnit
    Public Sub New(ByVal unit As Nevron.GraphicsCore.NMeasurementUnit)
        _unit = unit
    End Sub

    Public Overloads Overrides Function ToString() As String
        ' make meter into metre
        If _unit.Name = "Meter" Then
            Return "Metre"
        End If
        Return _unit.Name
    End Function
    Public ReadOnly Property Unit() As Nevron.GraphicsCore.NMeasurementUnit
        Get
            Return _unit
        End Get
    End Property
End Class
