Imports Nevron.GraphicsCore
Imports Nevron.Diagram
Imports System.IO

''' <summary>
''' Document-level settings bundled for binary serialization. DocRes is not set by the constructor,
''' so it stays 0 unless assigned later.
''' </summary>
<Serializable()> _
Friend Class NovoDocumentProps
    Friend BackGround As System.Drawing.Bitmap
    Friend Scale As Single
    Friend DSize As Drawing.Size
    Friend Units As NMeasurementUnit
    Friend DocRes As Integer
    Public Sub New(ByVal bmp As Drawing.Bitmap, ByVal sc As Single, ByVal sz As Drawing.Size, ByVal un As NMeasurementUnit)
        Me.BackGround = bmp
        Me.Scale = sc
        Me.DSize = sz
        Me.Units = un
    End Sub
    ''' <summary>
    ''' Serializes Me and ignores anObj, returning the BinaryFormatter bytes as Base64. Every field
    ''' in the graph, including the bitmap, must be serializable.
    ''' </summary>
    Friend Function Serialize(ByVal anObj As NovoDocumentProps) As String

        Dim bytesB64() As Byte
        Dim aFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim aMemoryStream As New MemoryStream

        aFormatter.Serialize(aMemoryStream, Me)
        bytesB64 = aMemoryStream.ToArray
        aMemoryStream.Close()
        Return Convert.ToBase64String(bytesB64)
    End Function

    ''' <summary>
    ''' Reverses Serialize. Input that is not valid Base64 makes Convert.FromBase64String throw
    ''' FormatException, and the result is converted implicitly to NovoDocumentProps.
    ''' </summary>
    Friend Shared Function DeSerialize(ByVal aStr As String) As NovoDocumentProps

        Dim aFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

        Dim aMemoryStream As New MemoryStream(Convert.FromBase64String(aStr))


        Dim theObj As NovoDocumentProps = aFormatter.Deserialize(aMemoryStream)
        aMemoryStream.Close()
        Return theObj
    End Function

End Class
<Serializable()> _
Friend Class NovoDocument

    ''' <summary>
    ''' Document settings and the list of drawing objects are serialized together as one graph.
    ''' </summary>
    Friend doc As NovoDocumentProps
    Friend objects As ArrayList

    ''' <summary>
    ''' Also serializes Me rather than anObj, so every item in objects must be serializable or the
    ''' formatter throws.
    ''' </summary>
    Friend Function Serialize(ByVal anObj As NovoDocument) As String

        Dim bytesB64() As Byte
        Dim aFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim aMemoryStream As New MemoryStream

        aFormatter.Serialize(aMemoryStream, Me)
        bytesB64 = aMemoryStream.ToArray
        aMemoryStream.Close()
        Return Convert.ToBase64String(bytesB64)
    End Function

    Friend Shared Function DeSerialize(ByVal aStr As String) As NovoDocument

        Dim aFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

        Dim aMemoryStream As New MemoryStream(Convert.FromBase64String(aStr))


        Dim theObj As NovoDocument = aFormatter.Deserialize(aMemoryStream)
        aMemoryStream.Close()
        Return theObj
    End Function

End Class
