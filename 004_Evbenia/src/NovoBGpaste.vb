' A serializable rectangle shape that keeps its model bounds updated automatically and has zero
' weight.
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

<Serializable()> Friend Class NovoBGpaste
 Inherits NovoRectangle
 Public Sub New()
  MyBase.New()
  Me.AutoUpdateModelBounds = True
  MyBase.Weight = 0
  ' Turns off interactive editing of base points, rotated bounds and rotation.
  MyBase.InteractionStyle.EditBasePoints = False
  MyBase.InteractionStyle.EditRotatedBounds = False
  MyBase.InteractionStyle.EditRotation = False
 End Sub
End Class
