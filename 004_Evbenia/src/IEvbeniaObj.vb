Imports Nevron.Diagram

''' <summary>
''' The drawing objects of the toolbox: the manager draws, adds and tracks them through these
''' members, the serializer clones them and the properties code sets their font.
''' </summary>
Public Interface IEvbeniaObj

    ''' <summary>Adds the finished object to the layer; True when it was added.</summary>
    Function AddToDocument(ByRef aDoc As NLayer) As Boolean

    ''' <summary>True once the object belongs to the document.</summary>
    Property IsInDocument() As Boolean

    ''' <summary>True when the click point may be used to draw the object.</summary>
    Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean

    ''' <summary>Draws the object from the clicked points and returns what was drawn.</summary>
    Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object

    ''' <summary>A copy of the object, used when a drawing is opened or objects are pasted.</summary>
    Function NovoClone() As Object

    ''' <summary>True when the object's fill may be transparent.</summary>
    ReadOnly Property SupportsTransparency() As Boolean

    ''' <summary>The font of the object's text.</summary>
    Property myFont() As Font

End Interface

''' <summary>
''' The older set of shape members, kept by the table.
''' </summary>
Public Interface IShape
    Property myHeight() As Integer
    Property myWidth() As Integer
    Property FillColour() As Color
    Property StrokeColour() As Color
    Property Weight() As Integer
    Property myFont() As Font
End Interface
