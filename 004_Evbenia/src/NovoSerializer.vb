Imports System.IO
Imports Nevron.Diagram

''' <summary>
''' Wrapper that stores an object together with its runtime type, so DeSerialize can tell what to
''' rebuild.
''' </summary>
<Serializable()> _
Public Class NovoSerializer
    Public NovoType As Type
    Public NovoObject As Object
    Friend Function Serialize(ByVal anObj As Object) As String

        Dim bytesB64() As Byte
        Dim aFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim aMemoryStream As New MemoryStream

        NovoType = anObj.GetType
        ' Events on a NovoTable are unhooked before formatting and rehooked afterwards. If the
        ' formatter throws, the rehook does not run.
        If TypeOf anObj Is NovoTable Then
            DirectCast(anObj, NovoTable).UnHookEvents()
        End If
        Me.NovoObject = anObj
        aFormatter.Serialize(aMemoryStream, Me)
        bytesB64 = aMemoryStream.ToArray
        aMemoryStream.Close()
        If TypeOf anObj Is NovoTable Then
            DirectCast(anObj, NovoTable).ReHookEvents()
        End If
        Return Convert.ToBase64String(bytesB64)
    End Function

    ''' <summary>
    ''' After decoding, creates a fresh instance of the recorded type only to take its UniqueId,
    ''' which requires a parameterless constructor and an NModel type. The stored object is cloned
    ''' through NovoClone, given that id and added to the active layer. The wrapper is returned, not
    ''' the clone, and Nothing is returned when the clone is Nothing.
    ''' </summary>
    Friend Shared Function DeSerialize(ByRef aDoc As NDrawingDocument, ByVal aStr As String) As Object

        Dim aFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

        Dim aMemoryStream As New MemoryStream(Convert.FromBase64String(aStr))

        Dim theObj As NovoSerializer = aFormatter.Deserialize(aMemoryStream)

        aMemoryStream.Close()
        Dim q As Object
        Dim newObj As Object = Activator.CreateInstance(theObj.NovoType)

        q = CType(theObj.NovoObject, IEvbeniaObj).NovoClone
        If q IsNot Nothing Then
            q.UniqueId = CType(newObj, NModel).UniqueId
            mainFrm.pnlView.SetMarkup()
            aDoc.ActiveLayer.AddChild(CType(q, Nevron.Dom.INNode))
            If TypeOf q Is NovoTable Then
                Dim aTable As NovoTable
                aTable = New NovoTable(CType(q, NovoTable).RowsCount, CType(q, NovoTable).ColumnCount)
                aTable.Bounds = CType(theObj.NovoObject, NModel).Bounds
            End If
            Return theObj
        End If
    End Function

End Class
