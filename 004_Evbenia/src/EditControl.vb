' A text box that the diagram library can use as an in-place editor for a diagram element; it
' stores the element only as a NovoExpandingLabel and hands that same label back as Node.
Option Strict On
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

Imports Nevron.Drawing
Imports System.Windows.Forms


Public Class EditControl
    Inherits TextBox
    Implements INInplaceEditControl

    Private myLabel As NovoExpandingLabel
#Region " Public Properties "
    Public Property Node() As Nevron.Diagram.INDiagramElement Implements Nevron.Diagram.INInplaceEditControl.Node
        Get
            Return myLabel
        End Get
        Set(ByVal Value As Nevron.Diagram.INDiagramElement)
            ' Any element that is not a NovoExpandingLabel throws InvalidCastException here, while
            ' Nothing is stored as Nothing.
            myLabel = CType(Value, NovoExpandingLabel)
        End Set
    End Property
    Public Sub Transform(ByVal sceneToDevice As Nevron.Diagram.NTransform, ByVal worldToDevice As Nevron.Diagram.NTransform) Implements Nevron.Diagram.INInplaceEditControl.Transform

    End Sub


#End Region

End Class
