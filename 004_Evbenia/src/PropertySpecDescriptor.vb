' Defines a name-holding attribute and the descriptor that PropManager creates for each shown
' property. PropertySpecDescriptor forwards every read, write and reset to the original
' descriptor, applied to the wrapped object. It ignores the component the grid passes in, which is
' the PropManager returned as owner. Its display name comes from the marked member's attribute
' when one is found, and each write refreshes the main form's diagram.
Imports System.Reflection
Imports Nevron.Dom
Imports Nevron.UI.WinForm.Designer

<Serializable()> _
Public Class PropertyName
    Inherits Attribute
    Private Fname As String = ""

    Public Sub New(ByVal Fn As String)
        Fname = Fn
    End Sub

    Public Property Name() As String
        Get
            Return Me.Fname
        End Get
        Set(ByVal Value As String)
            Me.Fname = Value
        End Set
    End Property

End Class

<Serializable()> _
Public Class PropertySpecDescriptor
    Inherits System.ComponentModel.PropertyDescriptor

    Dim _ParentObject As Object
    Dim _PM As PropManager
    Dim _PD As System.ComponentModel.PropertyDescriptor
    Dim _displayName As String

    Public Sub New(ByVal PD As System.ComponentModel.PropertyDescriptor, ByRef ParentObject As Object, ByVal PM As PropManager)

        MyBase.New(PD)
        _PD = PD
        _PM = PM
        _ParentObject = ParentObject
            ' Serves as the fallback name when no member with this name carries a
            ' PropertyAttribute.
            _displayName = _PD.DisplayName

        Dim _t As Type = _ParentObject.GetType
        Dim _mis As MemberInfo() = _t.FindMembers( _
           MemberTypes.All, _
           BindingFlags.Static Or BindingFlags.Public Or BindingFlags.Instance, _
           AddressOf MemberFilter.DelegateToSearchCriteria, _
           Nothing)

        ' Every member with the descriptor's name is checked, so if several carry the attribute,
        ' the last one's Name wins; only the first attribute on each member is read.
        For Each _mi As MemberInfo In _mis
            If _mi.Name = _PD.Name Then
                Dim _attributes() As Object = _mi.GetCustomAttributes(GetType(PropertyAttribute), False)
                            If _attributes.Length > 0 Then
                                _displayName = CType(_attributes(0), PropertyAttribute).Name
                            End If
            End If
        Next
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return _PD.CanResetValue(_ParentObject)
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            ' Reports the wrapper's type, because the grid's component is the PropManager and not
            ' the wrapped object.
            Return _PM.GetType
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return (_PD.GetValue(_ParentObject))
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return _PD.IsReadOnly
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return _PD.PropertyType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
        _PD.ResetValue(_ParentObject)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        ' Values set from the grid land on the wrapped object, and the drawing's views are then
        ' refreshed so the change shows.
        _PD.SetValue(_ParentObject, value)
        mainFrm.pnlView.drawDocument.SmartRefreshAllViews()
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return _PD.ShouldSerializeValue(_ParentObject)
    End Function

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return Me._displayName
        End Get
    End Property

End Class
