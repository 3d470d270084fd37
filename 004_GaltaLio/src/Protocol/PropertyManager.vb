' Wraps any object so a property grid shows only the properties a DataTable selects. Most
' descriptor queries pass straight through to TypeDescriptor for the wrapped object. GetProperties
' filters the wrapped object's descriptors by the table rows whose "show" column is true, and
' GetDefaultProperty returns the first entry of that filtered list. Without a table, or with an
' empty one, every property is shown.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports GaltaLio.Helper

Namespace Protocol
Public Class PropertyManager
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' The wrapped object; every pass-through call and GetPropertyOwner use it.
    ''' </summary>
    Public _Obj As Object
    Public Sub New(ByVal SelectedObjekt As Object)
        _Obj = SelectedObjekt
    End Sub

    Private _DT As DataTable
    ''' <summary>
    ''' Expects the columns "show" and "PropertyName". The table is read again on each GetProperties
    ''' call, so replacing it changes the next result.
    ''' </summary>
    Public Property PropertyList() As DataTable
        Get
            Return _DT
        End Get
        Set(ByVal value As DataTable)
            _DT = value
        End Set
    End Property

    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        ' The True flag skips _Obj's own ICustomTypeDescriptor and uses its reflection metadata.
        Return TypeDescriptor.GetAttributes(_Obj, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(_Obj, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(_Obj, True)
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(_Obj, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(_Obj, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Try
            ' Uses the filtered list, so the first shown property becomes the default. If that
            ' list is empty, indexing throws and Nothing is returned.
            Return CType(Me, ICustomTypeDescriptor).GetProperties(Nothing)(0)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(_Obj, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(_Obj, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(_Obj, attributes, True)
    End Function

    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return CType(Me, ICustomTypeDescriptor).GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' For a row with show = True and PropertyName "Port1", the scan adds "Port1", plus a browsable
    ''' "name" property and non-browsable ones met before the match. Rows with show = False add
    ''' nothing. Any exception, such as a DBNull "show" value failing CBool or a missing column, is
    ''' logged and Nothing is returned.
    ''' </summary>
    Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Try
            If (Not _DT Is Nothing) Then
                Dim PropertyDescriptors As New PropertyDescriptorCollection(Nothing)
                If _DT.Rows.Count > 0 Then
                    For Each R As DataRow In _DT.Rows
                        If CBool(R("show")) Then
                            ' TypeDescriptor.GetProperties(_Obj) honours _Obj's own
                            ' ICustomTypeDescriptor, so a wrapped PDim_OutputBehaviour offers only
                            ' its PortN descriptors here.
                            For Each PropertyDescriptor As PropertyDescriptor In TypeDescriptor.GetProperties(_Obj)
                                If PropertyDescriptor.IsBrowsable = True Then
                                    ' A browsable property named "name", compared
                                    ' case-insensitively and trimmed, is added for every shown row
                                    ' but only once in total.
                                    If PropertyDescriptor.Name.ToLower.Trim = "name" Then
                                        If PropertyDescriptors.Contains(PropertyDescriptor) = False Then
                                            PropertyDescriptors.Add(PropertyDescriptor)
                                        End If
                                    Else
                                        If PropertyDescriptor.Name.ToLower.Trim = R("PropertyName").ToString.ToLower.Trim Then
                                            PropertyDescriptors.Add(PropertyDescriptor)
                                            ' Stops scanning for this row after the match, so
                                            ' properties after it in the collection are not
                                            ' visited for this row.
                                            Exit For
                                        End If
                                    End If
                                Else
                                    ' Non-browsable properties are added once whenever the scan
                                    ' reaches them, regardless of the row's PropertyName.
                                    If PropertyDescriptors.Contains(PropertyDescriptor) = False Then
                                        PropertyDescriptors.Add(PropertyDescriptor)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    Return PropertyDescriptors
                Else
                    ' An empty table means no filtering, the same as having no table at all.
                    Return TypeDescriptor.GetProperties(_Obj)
                End If
            Else
                Return TypeDescriptor.GetProperties(_Obj)
            End If
        Catch ne As NullReferenceException
            ' The result is Nothing rather than an empty collection, and the error text goes
            ' through CCoreHelper.DebugPrint.
            CCoreHelper.DebugPrint("NullReferenceException 0x4015E: " & ne.ToString)
            Return Nothing
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x4015F: " & ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        ' Returns the wrapped object, so descriptor reads and writes act on it and not on this
        ' wrapper.
        Return _Obj
    End Function

End Class
End Namespace
