Imports System.Reflection

''' <summary>
''' Attribute that carries a display name and an optional description; the description is an empty
''' string, never Nothing, when the constructor gets only a name.
''' </summary>
<Serializable()> Public Class EvbeniaObjectAttribute
    Inherits System.Attribute
    Private _PropName As String
    Private _Description As String = ""

    Public Property Name() As String
        Get
            Return _PropName
        End Get
        Set(ByVal value As String)
            _PropName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Sub New(ByVal pName As String, Optional ByVal _Desc As String = "")
        _PropName = pName
        _Description = _Desc
    End Sub
End Class
<Serializable()> Public Class PropertyAttribute
    Inherits System.Attribute
    Private _PropName As String
    Private _PropValues() As Object

    Public Property Name() As String
        Get
            Return _PropName
        End Get
        Set(ByVal value As String)
            _PropName = value
        End Set
    End Property

    Public Property Values() As Object()
        Get
            Return _PropValues
        End Get
        Set(ByVal value As Object())
            _PropValues = value
        End Set
    End Property

    ''' <summary>
    ''' Splits the comma-separated list into Values with no trimming, so "Solid,Dash" becomes two
    ''' String elements "Solid" and "Dash", stored in an Object array.
    ''' </summary>
    Public Sub New(ByVal pName As String, ByVal vals As String)
        _PropName = pName
        _PropValues = vals.Split(","c)
    End Sub

End Class

Public Class MemberFilter

    ''' <summary>
    ''' Matches any member that has PropertyAttribute applied, including through inheritance because
    ''' of the True argument; objSearch is ignored. The signature fits the
    ''' System.Reflection.MemberFilter delegate, so it can be passed to Type.FindMembers.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As MemberInfo, ByVal objSearch As Object) As Boolean
        Return objMemberInfo.IsDefined(GetType(PropertyAttribute), True)
    End Function

End Class
