' Shows an object's properties in the grdProperties property grid: SetObjectProperties ignores
' Nothing, keeps the object in _ActiveObj and binds a new PropManager wrapper around it to the
' grid.
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Infragistics.Win


Public Class PropertiesPanel
    Inherits NovoPanel

    Private _TitleText As String
    Private _DescText As String
    Private _LastType As System.Type = GetType(String)

    Private _ActiveObj As Object

    Private _PropertyUICache As ArrayList

    Public Sub New()

        MyBase.New()

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub SetObjectProperties(ByVal aDrawnObj As Object)

        Dim pm As PropManager

        If aDrawnObj Is Nothing Then Exit Sub
        _ActiveObj = aDrawnObj

        pm = New PropManager(aDrawnObj)

        ' Exceptions from binding or refreshing the grid are swallowed, so a failure there does
        ' not reach the caller.
        Try
            grdProperties.SelectedObject = pm
            grdProperties.Refresh()
        Catch ex As Exception

        End Try


    End Sub

End Class
