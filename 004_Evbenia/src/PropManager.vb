' Wraps an object for a property grid so that only its members marked with PropertyAttribute are
' shown. The constructor uses reflection to collect the names of the marked public members.
' GetProperties then takes the object's own property descriptors, keeps those whose names were
' collected, and wraps each in a PropertySpecDescriptor that reads and writes the wrapped object.
' The remaining ICustomTypeDescriptor members hand the wrapped object to TypeDescriptor unchanged.
Imports System.ComponentModel
Imports System.Reflection

<Serializable()> _
Public Class PropManager
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Holds the attribute instances found on the marked members, one entry per attribute.
    ''' </summary>
    Dim PropsToAdd As ArrayList
    ''' <summary>
    ''' Holds the names of the marked members; FilterProperties keeps a descriptor only when its
    ''' name is in this list.
    ''' </summary>
    Dim NamesToAdd As ArrayList
    Dim _Obj As Object

    Public Sub New(ByVal SelectedObject As Object)
        _Obj = SelectedObject

        If _Obj Is Nothing Then Exit Sub

        PropsToAdd = New ArrayList
        NamesToAdd = New ArrayList
        Dim _t As Type = _Obj.GetType
        ' Searches public static and instance members of every kind, fields and methods included,
        ' though only names that match property descriptors end up shown.
        Dim _mis As MemberInfo() = _t.FindMembers( _
           MemberTypes.All, _
           BindingFlags.Static Or BindingFlags.Public Or BindingFlags.Instance, _
           AddressOf MemberFilter.DelegateToSearchCriteria, _
           Nothing)

        For Each _mi As MemberInfo In _mis
            Dim _attributes() As Object = _mi.GetCustomAttributes(GetType(PropertyAttribute), False)
            ' A name is recorded once per marked member, so overloads sharing a name can add it
            ' twice. This does not duplicate properties, because FilterProperties visits each
            ' descriptor once and only asks Contains.
            If _attributes.Length > 0 Then
                NamesToAdd.Add(_mi.Name)
                For i As Integer = 0 To _attributes.Length - 1
                    Dim newPropertyName As PropertyAttribute = CType(_attributes(i), PropertyAttribute)

                    PropsToAdd.Add(newPropertyName)
                Next
            End If
        Next
    End Sub

    Public Function GetAttributes() As System.ComponentModel.AttributeCollection _
                                    Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        ' True makes TypeDescriptor bypass any custom type descriptor on the object and describe
        ' its type directly; the other delegating members do the same.
        Return TypeDescriptor.GetAttributes(_Obj, True)
    End Function

    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(_Obj, True)
    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(_Obj, True)
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(_Obj, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(_Obj, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        ' The default property is the first marked one. With no marked properties there is no
        ' default and Nothing is returned.
        Dim props As PropertyDescriptorCollection = CType(Me, System.ComponentModel.ICustomTypeDescriptor).GetProperties(Nothing)
        If props.Count = 0 Then Return Nothing
        Return props(0)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(_Obj, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(_Obj, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(_Obj, attributes, True)
    End Function

    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties

        Dim pdc As PropertyDescriptorCollection = _
                     TypeDescriptor.GetProperties(_Obj, True)
        ' FilterProperties returns Object, so its result is cast back to a collection here.
        Return CType(FilterProperties(pdc), PropertyDescriptorCollection)

    End Function

    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties

        ' TypeDescriptor applies any attribute filter first, and the marked-name filter then runs
        ' on what remains.
        Dim pdc As PropertyDescriptorCollection = TypeDescriptor.GetProperties(_Obj, attributes, True)
        Return CType(FilterProperties(pdc), PropertyDescriptorCollection)

    End Function

    ''' <summary>
    ''' This wrapper is reported as the owner: its descriptors read and write the wrapped object,
    ''' and a grid that shows the owner in place of the selection (Mono's) still lists only the
    ''' marked properties.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    Private Function FilterProperties(ByVal pdc As PropertyDescriptorCollection) As Object

        ' Starts empty and receives only marked properties, in the order TypeDescriptor returned
        ' them.
        Dim newPDC As New PropertyDescriptorCollection(New PropertyDescriptor() {})
        ' It is faster to loop through one property at a time 
        ' than to use Find or Remove on the collection.
        For Each pd As PropertyDescriptor In pdc
            If NamesToAdd.Contains(pd.Name) Then
                ' Each kept descriptor is tied to the wrapped object for reading and writing, and
                ' to this wrapper for its component type.
                newPDC.Add(New PropertySpecDescriptor(pd, _Obj, Me))
            End If
        Next
        Return newPDC
    End Function
End Class
