' Builds the drawing-scale choices for four drafting disciplines and converts between units using
' Nevron's measurement systems. The parameterless NDrawingScaleSystemPreset constructor creates
' four system presets. Each is made from a title, the Metric or English system (looked up once by
' name) and a hard-coded list of NDrawingScalePreset values, and the four are kept in the array
' that DrawingScales returns. Each system preset scans its list for the first entry flagged as
' default. NDrawingScalePreset only carries a title, two units and a Single factor, and both
' classes print as their title.
Imports Microsoft.VisualBasic
Imports Nevron.GraphicsCore
Imports Infragistics.Win

Public Class NDrawingScaleSystemPreset

    Public _Title As String = String.Empty
    Public _MeasurementSystem As NMeasurementSystem = Nothing
    Public _DrawingScalePresets As NDrawingScalePreset() = Nothing
    ''' <summary>
    ''' Holds the first entry of _DrawingScalePresets whose _IsDefault is True, or stays Nothing
    ''' when none is flagged.
    ''' </summary>
    Public _DefaultDrawingScalePreset As NDrawingScalePreset = Nothing
    ''' <summary>
    ''' These five fields are filled only by the parameterless constructor; instances made by the
    ''' three-argument constructor leave them Nothing.
    ''' </summary>
    Public _Architectural As NDrawingScaleSystemPreset = Nothing
    Public _CivilEngineering As NDrawingScaleSystemPreset = Nothing
    Public _Metric As NDrawingScaleSystemPreset = Nothing
    Public _MechanicalEngineering As NDrawingScaleSystemPreset = Nothing
    Public _DefaultDrawingScaleSystemPresets As NDrawingScaleSystemPreset() = Nothing

    ''' <summary>
    ''' These titles must stay declared above metricSystem and englishSystem: Shared initializers
    ''' run in textual order, so moving them below would pass Nothing to
    ''' GetMeasurementSystemFromName.
    ''' </summary>
    Private Shared titleMetric As String = "Metric"
    Private Shared titleEnglish As String = "English"

    ''' <summary>
    ''' Looked up once, when the class is first used, from Nevron's default manager. The unit-list
    ''' functions and the parameterless constructor all share these two instances.
    ''' </summary>
    Private Shared metricSystem As NMeasurementSystem = NMeasurementSystemManager.DefaultMeasurementSystemManager.GetMeasurementSystemFromName(titleMetric)
    Private Shared englishSystem As NMeasurementSystem = NMeasurementSystemManager.DefaultMeasurementSystemManager.GetMeasurementSystemFromName(titleEnglish)

    ''' <summary>
    ''' Returns the unit array of the shared Metric system; ImperialUnits does the same for the
    ''' English system.
    ''' </summary>
    Public Shared Function MetricUnits() As NMeasurementUnit()

        Return metricSystem.MeasurementUnits

    End Function

    Public Shared Function ImperialUnits() As NMeasurementUnit()
        Return englishSystem.MeasurementUnits

    End Function

    ''' <summary>
    ''' Gives the ratio Dest.ScaleToInch / Src.ScaleToInch, so ScaleToInch values of 12 for Dest and
    ''' 1 for Src give 12. This is Double division, so a Src value of zero yields Infinity or NaN
    ''' rather than an exception.
    ''' </summary>
    Public Shared Function ConvertUnits(ByVal Src As NMeasurementUnit, ByVal Dest As NMeasurementUnit) As Double
        Dim InchEnglishUnit As NInchEnglishUnit
        InchEnglishUnit = NEnglishUnit.Inch
        Return Dest.ScaleToInch / Src.ScaleToInch
    End Function

    ''' <summary>
    ''' Multiplies the Long distance by the unit's ScaleToInch and by 25.4, the millimetres in one
    ''' inch, working in Double. A distance of 3 with a ScaleToInch of 2 gives 3 * 2 * 25.4 = 152.4.
    ''' </summary>
    Public Shared Function ConvertUnits(ByVal Distance As Long, ByVal Munit As NMeasurementUnit) As Double
        Dim Result As Double
        Result = Distance * (Munit.ScaleToInch * 25.4)
        Return Result
    End Function

    ''' <summary>
    ''' Returns the four system presets built by the parameterless constructor, or Nothing on an
    ''' instance made with the three-argument constructor.
    ''' </summary>
    Friend Function DrawingScales() As NDrawingScaleSystemPreset()
        Return _DefaultDrawingScaleSystemPresets
    End Function

    ''' <summary>
    ''' Lets a system preset display as its title wherever it is turned into text, such as in a
    ''' list.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Title
    End Function

    ''' <summary>
    ''' Acts as the container of all system presets, and the array keeps the order Architectural,
    ''' Civil Engineering, Metric, Mechanical Engineering. This instance's own _Title stays empty
    ''' and its preset list stays Nothing.
    ''' </summary>
    Public Sub New()
        _Architectural = New NDrawingScaleSystemPreset("Architectural", englishSystem, GetArchitecturalPresets())
        _CivilEngineering = New NDrawingScaleSystemPreset("Civil Engineering", englishSystem, GetCivilEngineeringPresets())
        _Metric = New NDrawingScaleSystemPreset("Metric", metricSystem, GetMetricPresets())
        _MechanicalEngineering = New NDrawingScaleSystemPreset("Mechanical Engineering", metricSystem, GetMechanicalEngineeringPresets())
        _DefaultDrawingScaleSystemPresets = New NDrawingScaleSystemPreset() {_Architectural, _CivilEngineering, _Metric, _MechanicalEngineering}
    End Sub

    ''' <summary>
    ''' Keeps a reference to the given array, not a copy, as _DrawingScalePresets. A Nothing array
    ''' makes the For Each throw.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal measurementSystem As NMeasurementSystem, ByVal drawingScalePresets As NDrawingScalePreset())
        _Title = title
        _DrawingScalePresets = drawingScalePresets
        Dim preset As NDrawingScalePreset
        ' Exit Sub stops at the first flagged entry, so the earliest flagged one wins. With none
        ' flagged, as in the Metric list, the default stays Nothing.
        For Each preset In drawingScalePresets
            If preset._IsDefault Then
                _DefaultDrawingScalePreset = preset
                Exit Sub
            End If
        Next

    End Sub

    Protected Function GetArchitecturalPresets() As NDrawingScalePreset()
        ' Each entry passes the title, then the unit stored as _WorldMeasurementUnit, then the
        ' unit stored as _MeasurementUnit, then the factor; '1/8 in = 1 ft' gets 1.0F / 8.0F =
        ' 0.125. Only '1/2 in = 1 ft' passes True, making it this list's default.
        Dim presets As NDrawingScalePreset() = New NDrawingScalePreset() {New NDrawingScalePreset("1/8 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 8.0F), _
        New NDrawingScalePreset("1/4 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 4.0F), _
        New NDrawingScalePreset("3/8 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 3.0F / 8.0F), _
        New NDrawingScalePreset("1/2 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 2.0F, True), _
        New NDrawingScalePreset("3/4 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 3.0F / 4.0F), _
        New NDrawingScalePreset("1 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F), _
        New NDrawingScalePreset("1 1/2 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.5F), _
        New NDrawingScalePreset("3 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 3.0F), _
        New NDrawingScalePreset("1 ft = 1 ft", NEnglishUnit.Foot, NEnglishUnit.Foot, 1.0F)}
        Return presets
    End Function

    Protected Function GetCivilEngineeringPresets() As NDrawingScalePreset()
        ' Each factor is 1 divided by the feet per inch, so '1 in = 40 ft' stores 0.025. Single
        ' division makes values such as 1/90 the nearest Single rather than exact. '1 in = 30 ft'
        ' is the default.
        Dim presets As NDrawingScalePreset() = New NDrawingScalePreset() {New NDrawingScalePreset("1 in = 100 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 100.0F), _
        New NDrawingScalePreset("1 in = 90 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 90.0F), _
        New NDrawingScalePreset("1 in = 80 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 80.0F), _
        New NDrawingScalePreset("1 in = 70 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 70.0F), _
        New NDrawingScalePreset("1 in = 60 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 60.0F), _
        New NDrawingScalePreset("1 in = 50 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 50.0F), _
        New NDrawingScalePreset("1 in = 40 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 40.0F), _
        New NDrawingScalePreset("1 in = 30 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 30.0F, True), _
        New NDrawingScalePreset("1 in = 20 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 20.0F), _
        New NDrawingScalePreset("1 in = 10 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F / 10.0F), _
        New NDrawingScalePreset("1 in = 1 ft", NEnglishUnit.Inch, NEnglishUnit.Foot, 1.0F)}

        Return presets
    End Function

    Protected Function GetMetricPresets() As NDrawingScalePreset()
        ' Each factor counts the first unit per one of the second. '1:500' stores 2 millimetres
        ' per metre, since 1000 / 2 = 500, and '1:25' stores 4 centimetres per metre. The entries
        ' from 1:1 up use metres on both sides, and none is flagged as default.
        Dim presets As NDrawingScalePreset() = New NDrawingScalePreset() {New NDrawingScalePreset("1:1000", NMetricUnit.Millimeter, NMetricUnit.Meter, 1.0F), _
        New NDrawingScalePreset("1:500", NMetricUnit.Millimeter, NMetricUnit.Meter, 2.0F), _
        New NDrawingScalePreset("1:200", NMetricUnit.Millimeter, NMetricUnit.Meter, 5.0F), _
        New NDrawingScalePreset("1:100", NMetricUnit.Centimeter, NMetricUnit.Meter, 1.0F), _
        New NDrawingScalePreset("1:50", NMetricUnit.Centimeter, NMetricUnit.Meter, 2.0F), _
        New NDrawingScalePreset("1:25", NMetricUnit.Centimeter, NMetricUnit.Meter, 4.0F), _
        New NDrawingScalePreset("1:20", NMetricUnit.Centimeter, NMetricUnit.Meter, 5.0F), _
        New NDrawingScalePreset("1:10", NMetricUnit.Centimeter, NMetricUnit.Meter, 10.0F), _
        New NDrawingScalePreset("1:5", NMetricUnit.Centimeter, NMetricUnit.Meter, 20.0F), _
        New NDrawingScalePreset("1:2.5", NMetricUnit.Centimeter, NMetricUnit.Meter, 40.0F), _
        New NDrawingScalePreset("1:2", NMetricUnit.Centimeter, NMetricUnit.Meter, 50.0F), _
        New NDrawingScalePreset("1:1", NMetricUnit.Meter, NMetricUnit.Meter, 1.0F), _
        New NDrawingScalePreset("10:1", NMetricUnit.Meter, NMetricUnit.Meter, 10.0F), _
        New NDrawingScalePreset("20:1", NMetricUnit.Meter, NMetricUnit.Meter, 20.0F), _
        New NDrawingScalePreset("50:1", NMetricUnit.Meter, NMetricUnit.Meter, 50.0F), _
        New NDrawingScalePreset("100:1", NMetricUnit.Meter, NMetricUnit.Meter, 100.0F)}

        Return presets
    End Function

    Protected Function GetMechanicalEngineeringPresets() As NDrawingScalePreset()
        ' Both units are millimetres, so each factor equals the ratio in its title, from 1/32
        ' (0.03125) up to 10. '1:1' is the default.
        Dim presets As NDrawingScalePreset() = New NDrawingScalePreset() {New NDrawingScalePreset("1/32:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 1.0F / 32.0F), _
        New NDrawingScalePreset("1/16:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 1.0F / 16.0F), _
        New NDrawingScalePreset("1/8:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 1.0F / 8.0F), _
        New NDrawingScalePreset("1/4:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 1.0F / 4.0F), _
        New NDrawingScalePreset("1/2:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 1.0F / 2.0F), _
        New NDrawingScalePreset("1:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 1.0F, True), _
        New NDrawingScalePreset("2:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 2.0F), _
        New NDrawingScalePreset("4:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 4.0F), _
        New NDrawingScalePreset("6:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 6.0F), _
        New NDrawingScalePreset("8:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 8.0F), _
        New NDrawingScalePreset("10:1", NMetricUnit.Millimeter, NMetricUnit.Millimeter, 10.0F)}

        Return presets
    End Function

End Class

''' <summary>
''' Plain data for one scale choice. Its fields are public and read directly by
''' NDrawingScaleSystemPreset, whose constructor checks _IsDefault.
''' </summary>
Public Class NDrawingScalePreset
    Public _Title As String = ""
    Public _MeasurementUnit As NMeasurementUnit = Nothing
    Public _WorldMeasurementUnit As NMeasurementUnit = Nothing
    Public _Factor As Single = 1.0
    Public _IsDefault As Boolean = False

    ''' <summary>
    ''' The world unit argument comes before the measurement unit, the reverse of the field order.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal worldMeasurementUnit As NMeasurementUnit, ByVal measurementUnit As NMeasurementUnit, ByVal factor As Single, ByVal isDefault As Boolean)
        _Title = title
        _MeasurementUnit = measurementUnit
        _WorldMeasurementUnit = worldMeasurementUnit
        _Factor = factor
        _IsDefault = isDefault
    End Sub

    ''' <summary>
    ''' Same as the five-argument form but leaves _IsDefault at its False initializer; most list
    ''' entries use this one.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal worldMeasurementUnit As NMeasurementUnit, ByVal measurementUnit As NMeasurementUnit, ByVal factor As Single)
        _Title = title
        _MeasurementUnit = measurementUnit
        _WorldMeasurementUnit = worldMeasurementUnit
        _Factor = factor
    End Sub

    ''' <summary>
    ''' Leaves every field at its initializer: empty title, no units, factor 1.0 and not default.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Shows the preset as its title, for example '1:50'.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Title
    End Function
End Class
