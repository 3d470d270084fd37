' Defines the PropertyDescriptor subclasses nested in DALDARELReply that expose its
' remote-protocol, station, buffer-mode, Ethernet media, network-service, UDP checksum and
' fan-control properties to a property grid. The descriptors take a caller-supplied category
' string in their constructors. They read a value by casting the component to DALDARELReply and
' returning one of its properties. They write by converting the incoming object with CInt, CByte
' or CStr to the declared property type and assigning it. CanResetValue returns False throughout,
' and ShouldSerializeValue returns False wherever it is defined. Descriptor_FullDuplex and
' Descriptor_Net_Speed keep state: they remember the last component passed to GetValue and turn
' read-only unless its valSetEtherMedia equals autoneg.setting, so GetValue has to run before
' IsReadOnly can give that answer.
Option Strict Off

Imports System.ComponentModel

Namespace Protocol
    Partial Public Class DALDARELReply
        Implements System.ComponentModel.ICustomTypeDescriptor

#Region "Properties"

#Region "MG_Remote_Prot"

        ''' <summary>
        ''' Binds MGRemoteProt as an MG_Remote_Prot enum value. Its constructor, casts, integer
        ''' conversion and disabled reset are the pattern the descriptors below repeat, so a change
        ''' to that pattern here usually has to be made in each of them as well.
        ''' </summary>
        Public Class Descriptor_MGRemoteProt
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' Name and description come from My.Resources.Strings rather than literals. The array
            ''' carries two CategoryAttribute instances, CategoryAttribute.Data first and the
            ''' caller's category last. Because both share one attribute type, the descriptor keeps
            ''' only one of them for grouping. RefreshPropertiesAttribute(All) makes the grid
            ''' re-query every property of the component after this value is edited.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_MGRemoteProt, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MGRemoteProt), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            ''' <summary>
            ''' Returning False keeps the grid's Reset command unavailable. ResetValue below is
            ''' empty, so turning this to True without filling that method in would offer a Reset
            ''' that changes nothing.
            ''' </summary>
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            ''' <summary>
            ''' The TypeDescriptor machinery uses this type to decide which components the
            ''' descriptor applies to. GetValue and SetValue assume the same type through
            ''' DirectCast.
            ''' </summary>
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' DirectCast does no conversion. Any component that is not an DALDARELReply or a
                ' subclass throws InvalidCastException, which matches ComponentType.
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.MGRemoteProt
            End Function

            ''' <summary>
            ''' The row is editable regardless of the component's state, unlike the duplex and speed
            ''' descriptors further down, which consult the media setting.
            ''' </summary>
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' A grid takes its editor and converter from this type when no TypeConverterAttribute
            ''' is given. It has to match what GetValue returns and what SetValue produces, or the
            ''' grid's converted value and the stored value disagree.
            ''' </summary>
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(MG_Remote_Prot)
                End Get
            End Property

            ''' <summary>
            ''' Empty on purpose with CanResetValue returning False; a grid only calls it when reset
            ''' is allowed.
            ''' </summary>
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' The incoming object is turned into an Integer first and only then cast to the enum.
            ''' CInt accepts a boxed enum, a number or a numeric string. The string "2" becomes 2, a
            ''' Double 2.5 rounds to 2 and 3.5 to 4 (banker's rounding), and Nothing becomes 0. A
            ''' member name such as text letters rather than digits throws InvalidCastException. The
            ''' enum cast does not check that the number is a defined member, so any Integer reaches
            ''' the property.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As MG_Remote_Prot = CType(CInt(value), MG_Remote_Prot)
                typedComponent.MGRemoteProt = typedvalue
            End Sub

            ''' <summary>
            ''' With False the grid draws the value in regular rather than bold type, and designer
            ''' serialization skips it whatever the value is.
            ''' </summary>
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Uses the same name and description resources as Descriptor_MGRemoteProt, so the two
        ''' differ only in the property they bind, MGRemoteProt_en, and in its enum type
        ''' MG_Remote_Prot_en.
        ''' </summary>
        Public Class Descriptor_MGRemoteProt_en
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' Identical attribute set to the MG_Remote_Prot descriptor, including the duplicate
            ''' category pair and the refresh-all behaviour after an edit.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_MGRemoteProt, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MGRemoteProt), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' A Nothing component passes DirectCast as Nothing, and reading MGRemoteProt_en from
            ''' it then throws NullReferenceException rather than InvalidCastException.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.MGRemoteProt_en
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    ' Must stay in step with the cast in SetValue, which produces an
                    ' MG_Remote_Prot_en value.
                    Return GetType(MG_Remote_Prot_en)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Goes through CInt like the MG_Remote_Prot descriptor, so the same rounding,
            ''' Nothing-to-0 and unchecked enum cast rules apply before MGRemoteProt_en is assigned.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As MG_Remote_Prot_en = CType(CInt(value), MG_Remote_Prot_en)
                typedComponent.MGRemoteProt_en = typedvalue
            End Sub

            ''' <summary>
            ''' Returns False like its sibling, so the grid never marks this row as changed from a
            ''' default.
            ''' </summary>
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "RC_Remote_Prot"

        ''' <summary>
        ''' Binds RCRemoteProt as an RC_Remote_Prot enum value, built exactly like the MG pair above
        ''' but from the RC resource strings.
        ''' </summary>
        Public Class Descriptor_RCRemoteProt
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' The category argument is the only part of the attribute set that varies per
            ''' instance; name and description are fixed by the RC resources.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_RCRemoteProt, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RCRemoteProt), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns the enum boxed; the grid converts it to display text through the converter
            ''' chosen by PropertyType.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.RCRemoteProt
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(RC_Remote_Prot)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' An incoming 1.5 becomes 2 through CInt and is stored as RC_Remote_Prot value 2
            ''' whether or not that number names a member.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As RC_Remote_Prot = CType(CInt(value), RC_Remote_Prot)
                typedComponent.RCRemoteProt = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds RCRemoteProt_en as an RC_Remote_Prot_en value while showing the same RC name and
        ''' description as Descriptor_RCRemoteProt.
        ''' </summary>
        Public Class Descriptor_RCRemoteProt_en
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_RCRemoteProt, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RCRemoteProt), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Same cast rule as the other getters: a component that is neither DALDARELReply nor
            ''' derived from it throws InvalidCastException here.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.RCRemoteProt_en
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(RC_Remote_Prot_en)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Converted through CInt and cast to RC_Remote_Prot_en; a numeric string such as "3"
            ''' is accepted and stored as 3.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As RC_Remote_Prot_en = CType(CInt(value), RC_Remote_Prot_en)
                typedComponent.RCRemoteProt_en = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "This_Station"

        ''' <summary>
        ''' Binds This_Station as a plain Byte instead of an enum, so the grid edits it as a number.
        ''' </summary>
        Public Class Descriptor_This_Station
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' Uses the This_Station resource strings; otherwise the same attribute layout as the
            ''' protocol descriptors.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_This_Station, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_This_Station), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' The Byte comes back boxed, which matches PropertyType so the grid's numeric
            ''' converter can format it.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.This_Station
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' Without a TypeConverterAttribute the grid uses the Byte converter, so text typed
            ''' into the row is parsed as a number in the 0 to 255 range before SetValue sees it.
            ''' </summary>
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Byte)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' CByte checks the range: 17 stays 17, 254.6 rounds to 255, Nothing becomes 0, while
            ''' 256 or -1 throws OverflowException before the assignment, which leaves This_Station
            ''' as it was.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As Byte = CByte(value)
                typedComponent.This_Station = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "Multibuffer16"
        ''' <summary>
        ''' Binds DP_Buffer_Mode as a String and is the only descriptor here that attaches its own
        ''' converter, MultibufferStringConverter, through a TypeConverterAttribute.
        ''' </summary>
        Public Class Descriptor_DP_Buffer_Mode
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' PropertyDescriptor.Converter prefers a TypeConverterAttribute over the converter for
            ''' PropertyType, so the grid's display and parsing for this row go through
            ''' MultibufferStringConverter rather than the plain String converter.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_DP_Buffer_Mode, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_DP_Buffer_Mode), _
                                New System.ComponentModel.CategoryAttribute(category), _
                                New TypeConverterAttribute(GetType(MultibufferStringConverter)) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns the String as held by the component; any formatting for display is done by
            ''' the attached converter, not here.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.DP_Buffer_Mode
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' String is the type SetValue produces and the type the attached converter works
            ''' against.
            ''' </summary>
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(String)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' CStr passes a String through unchanged and turns a number into its text. A Nothing
            ''' value gives Nothing, which is then assigned to DP_Buffer_Mode as it is.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As String = CStr(value)
                typedComponent.DP_Buffer_Mode = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "Set Ethernet Media"

        ''' <summary>
        ''' Binds SetEtherMedia as an autoneg value. Descriptor_FullDuplex and Descriptor_Net_Speed
        ''' compare the component's valSetEtherMedia with autoneg.setting to decide whether they are
        ''' editable.
        ''' </summary>
        Public Class Descriptor_SetEtherMedia
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' RefreshPropertiesAttribute(All) matters most on this row: after an edit the grid
            ''' re-queries every property, which is when the duplex and speed rows re-evaluate
            ''' IsReadOnly.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_SetEtherMedia, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_SetEtherMedia), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns SetEtherMedia; the duplex and speed descriptors read valSetEtherMedia
            ''' instead when deciding editability.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.SetEtherMedia
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(autoneg)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' A boxed autoneg member converts through CInt to its underlying number and is cast
            ''' back, so grid selections survive the round trip. Numbers outside the defined members
            ''' pass the cast unchecked.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As autoneg = CType(CInt(value), autoneg)
                typedComponent.SetEtherMedia = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Reads SetEtherMedia_en and reports autoneg_en as its type, while showing the same name
        ''' and description as Descriptor_SetEtherMedia.
        ''' </summary>
        Public Class Descriptor_SetEtherMedia_en
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_SetEtherMedia, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_SetEtherMedia), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' The getter is the only member that touches SetEtherMedia_en; the setter below writes
            ''' elsewhere.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Return typedComponent.SetEtherMedia_en
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' The grid offers autoneg_en members for this row, while SetValue converts the choice
            ''' to autoneg.
            ''' </summary>
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(autoneg_en)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Writes do not go to SetEtherMedia_en: the chosen autoneg_en value is reduced to its
            ''' number and stored through SetEtherMedia as an autoneg. For example, an autoneg_en
            ''' member with underlying value 1 is stored as autoneg value 1.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As autoneg = CType(CInt(value), autoneg)
                typedComponent.SetEtherMedia = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "Full_Duplex"

        ''' <summary>
        ''' Binds FullDuplex as a fulldup value, and its editability follows the Ethernet media
        ''' setting of the last component it read.
        ''' </summary>
        Public Class Descriptor_FullDuplex
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' The component last seen by GetValue. IsReadOnly receives no component argument, so
            ''' it reads this field instead; the answer reflects whichever DALDARELReply this
            ''' descriptor instance last returned a value for, and the field is Nothing until the
            ''' first GetValue call.
            ''' </summary>
            Private lssreplay As DALDARELReply

            ''' <summary>
            ''' Same attribute layout as the other rows; RefreshProperties.All is what makes the
            ''' grid re-query this row's value after an edit elsewhere.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FullDuplex, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FullDuplex), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Caching the component before returning is the step that lets IsReadOnly look at the
            ''' media setting. Without it, IsReadOnly would keep returning False.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FullDuplex
            End Function

            ''' <summary>
            ''' A cached reply whose valSetEtherMedia equals autoneg.setting gives False, so the row
            ''' is editable. Any other media value gives True, so duplex can only be changed in the
            ''' grid while that media mode is selected.
            ''' </summary>
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    If lssreplay Is Nothing Then Return False ' Mono's grid asks before GetValue
                    If lssreplay.valSetEtherMedia = autoneg.setting Then
                        Return False
                    Else
                        Return True
                    End If
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(fulldup)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' SetValue does not consult IsReadOnly, so a direct call assigns FullDuplex whatever
            ''' the media setting is; only the grid enforces the read-only flag. The value passes
            ''' through CInt before the fulldup cast.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As fulldup = CType(CInt(value), fulldup)
                typedComponent.FullDuplex = typedvalue
            End Sub

            ''' <summary>
            ''' Returns False, so the grid shows the duplex value unbolded even while it is
            ''' read-only.
            ''' </summary>
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "Net_Speed"

        ''' <summary>
        ''' Binds Net_Speed as a netspeed value, with the same media-dependent editability as
        ''' Descriptor_FullDuplex.
        ''' </summary>
        Public Class Descriptor_Net_Speed
            Inherits System.ComponentModel.PropertyDescriptor

            ''' <summary>
            ''' Holds the component last passed to GetValue, for IsReadOnly to inspect; it is
            ''' separate from the field in Descriptor_FullDuplex, so each descriptor instance tracks
            ''' its own last component.
            ''' </summary>
            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_Net_Speed, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Net_Speed), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Stores the component for IsReadOnly before returning Net_Speed, mirroring the duplex
            ''' descriptor.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).Net_Speed
            End Function

            ''' <summary>
            ''' Example: with the cached reply's valSetEtherMedia equal to autoneg.setting the speed
            ''' row is editable; with any other media value it is locked. After SetEtherMedia is
            ''' edited, the grid's refresh calls GetValue again before this is re-read.
            ''' </summary>
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    If lssreplay Is Nothing Then Return False ' Mono's grid asks before GetValue
                    If lssreplay.valSetEtherMedia = autoneg.setting Then
                        Return False
                    Else
                        Return True
                    End If
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(netspeed)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' The netspeed value is produced by CInt followed by an unchecked enum cast, so speeds
            ''' are stored by number; for example, an incoming "2" becomes netspeed value 2.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As netspeed = CType(CInt(value), netspeed)
                typedComponent.Net_Speed = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "DNS_SD_on"

        ''' <summary>
        ''' Binds DNS_SD_on as an onoff value and stays editable in every media mode.
        ''' </summary>
        Public Class Descriptor_DNS_SD_on
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            ''' <summary>
            ''' Uses the DNS_SD_on resource strings with the usual data and caller category
            ''' attributes.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_DNS_SD_on, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_DNS_SD_on), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns DNS_SD_on after casting; a foreign component type throws
            ''' InvalidCastException here.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).DNS_SD_on
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(onoff)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' onoff is reached through CInt, so a boxed onoff member, a number or a numeric string
            ''' all work, and Nothing becomes 0.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As onoff = CType(CInt(value), onoff)
                typedComponent.DNS_SD_on = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class
#End Region

#Region "FTP_on"
        ''' <summary>
        ''' Binds FTP as an onoff value; it is the only descriptor here whose name and description
        ''' are not taken from the resources.
        ''' </summary>
        Public Class Descriptor_FTP
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            ''' <summary>
            ''' The literals "FTP" and "Start FTP Server" show the same text whatever the UI
            ''' culture. "FTP" is also the descriptor's Name, which lookups such as
            ''' PropertyDescriptorCollection.Find use.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New("FTP", _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute("Start FTP Server"), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FTP boxed as onoff, matching PropertyType.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FTP
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(onoff)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Same CInt-then-cast conversion as the other onoff rows before FTP is assigned.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As onoff = CType(CInt(value), onoff)
                typedComponent.FTP = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class
#End Region

#Region "RDM_Over_Eth"

        ''' <summary>
        ''' Binds RDM_over_Eth as an RDMoverEth value and converts through CByte instead of CInt.
        ''' </summary>
        Public Class Descriptor_RDM_over_Eth
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_RDM_over_Eth, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_over_Eth), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns RDM_over_Eth; the grid formats it through the converter for RDMoverEth.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).RDM_over_Eth
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(RDMoverEth)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' CByte limits the number to 0 to 255 before the enum cast: 3 becomes RDMoverEth value
            ''' 3, and 300 or -1 throws OverflowException, leaving RDM_over_Eth unchanged. A boxed
            ''' RDMoverEth member converts through its underlying value.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As RDMoverEth = CType(CByte(value), RDMoverEth)
                typedComponent.RDM_over_Eth = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds RDM_over_Eth_en as an RDMoverEth_en value while sharing the RDM_over_Eth name and
        ''' description resources.
        ''' </summary>
        Public Class Descriptor_RDM_over_Eth_en
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_RDM_over_Eth, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_over_Eth), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns RDM_over_Eth_en; with a Nothing component the property read throws
            ''' NullReferenceException.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).RDM_over_Eth_en
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(RDMoverEth_en)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Same 0 to 255 check through CByte as Descriptor_RDM_over_Eth, followed by an
            ''' unchecked cast to RDMoverEth_en.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As RDMoverEth_en = CType(CByte(value), RDMoverEth_en)
                typedComponent.RDM_over_Eth_en = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "Telnet_on"

        ''' <summary>
        ''' Binds Telnet_on as an onoff value that is editable regardless of other settings.
        ''' </summary>
        Public Class Descriptor_Telnet_on
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_Telnet_on, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Telnet_on), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns Telnet_on boxed as onoff.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).Telnet_on
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(onoff)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' A Double such as 0.5 rounds to 0 through CInt before the onoff cast, so fractional
            ''' input lands on an integer member value.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As onoff = CType(CInt(value), onoff)
                typedComponent.Telnet_on = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "mDNS_on"

        ''' <summary>
        ''' Binds mDNS_on as an onoff value, built like the Telnet and DNS_SD rows from its own
        ''' resource strings.
        ''' </summary>
        Public Class Descriptor_mDNS_on
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_mDNS_on, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_mDNS_on), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns mDNS_on after the usual DirectCast to DALDARELReply.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).mDNS_on
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(onoff)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Converted through CInt and cast to onoff, so Nothing stores 0 and an unlisted number
            ''' is kept as it is.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As onoff = CType(CInt(value), onoff)
                typedComponent.mDNS_on = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#Region "UDP Checksummode off"

        ''' <summary>
        ''' Binds UDP_ChkSOff as a UDP_ChecksumOff value; its name and description come from the
        ''' Send_Checksum_Off resource entries, not from entries named after the property.
        ''' </summary>
        Public Class Descriptor_UDP_ChkSOff
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            ''' <summary>
            ''' Resource names differ from the property name here, so renaming either side does not
            ''' change the other.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_Send_Checksum_Off, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Send_Checksum_Off), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns UDP_ChkSOff boxed as UDP_ChecksumOff.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).UDP_ChkSOff
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(UDP_ChecksumOff)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' CInt followed by an unchecked cast to UDP_ChecksumOff; a numeric string such as "1"
            ''' is accepted.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As UDP_ChecksumOff = CType(CInt(value), UDP_ChecksumOff)
                typedComponent.UDP_ChkSOff = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class


#End Region

#Region "Fan Control"
        ''' <summary>
        ''' First of several fan descriptors that share the Name_FanControl and
        ''' Description_FanControl resources. Each one binds a different property and enum, so the
        ''' grid label alone does not tell them apart. This one binds FanControl.
        ''' </summary>
        Public Class Descriptor_FanControl
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            ''' <summary>
            ''' Same resources and attribute set as the other fan descriptors; only the category
            ''' argument can differ between instances.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FanControl boxed as the FanControl enum.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FanControl
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(FanControl)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Fan values go through CByte: 2 is cast to FanControl value 2, and 256 or a negative
            ''' number throws OverflowException before FanControl is touched.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As FanControl = CType(CByte(value), FanControl)
                typedComponent.FanControl = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds FanControl_RM as a FanControl_RM value under the shared fan label.
        ''' </summary>
        Public Class Descriptor_FanControl_RM
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FanControl_RM boxed as its enum type.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FanControl_RM
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(FanControl_RM)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' CByte enforces 0 to 255, then the cast to FanControl_RM is unchecked against defined
            ''' members.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As FanControl_RM = CType(CByte(value), FanControl_RM)
                typedComponent.FanControl_RM = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds FanControlMGneu as a FanControlMGneu value under the shared fan label.
        ''' </summary>
        Public Class Descriptor_FanControlMGneu
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FanControlMGneu; the grid's converter comes from the FanControlMGneu type.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FanControlMGneu
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(FanControlMGneu)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Same CByte range check as the other fan rows; for example, 1.5 rounds to 2 and is
            ''' stored as FanControlMGneu value 2.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As FanControlMGneu = CType(CByte(value), FanControlMGneu)
                typedComponent.FanControlMGneu = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds FanControlWM, whose enum type is spelled FanControl_WM, under the shared fan
        ''' label.
        ''' </summary>
        Public Class Descriptor_FanControlWM
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FanControlWM boxed as FanControl_WM.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FanControlWM
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' The type name FanControl_WM differs from the property name FanControlWM;
            ''' PropertyType and the SetValue cast both use FanControl_WM.
            ''' </summary>
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(FanControl_WM)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Converted through CByte and cast to FanControl_WM; out-of-range numbers throw
            ''' OverflowException and leave FanControlWM as it was.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As FanControl_WM = CType(CByte(value), FanControl_WM)
                typedComponent.FanControlWM = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds FanControl_en as a FanControl_en value under the shared fan label.
        ''' </summary>
        Public Class Descriptor_FanControl_en
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FanControl_en boxed as its enum type.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FanControl_en
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(FanControl_en)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' CByte then an unchecked cast to FanControl_en; Nothing becomes 0.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As FanControl_en = CType(CByte(value), FanControl_en)
                typedComponent.FanControl_en = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Binds FanControlMGneu_en as a FanControlMGneu_en value under the shared fan label.
        ''' </summary>
        Public Class Descriptor_FanControlMGneu_en
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(DALDARELReply)
                End Get
            End Property

            ''' <summary>
            ''' Returns FanControlMGneu_en boxed as its enum type.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                lssreplay = DirectCast(component, DALDARELReply)
                Return DirectCast(component, DALDARELReply).FanControlMGneu_en
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(FanControlMGneu_en)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            ''' <summary>
            ''' Same CByte conversion as the other fan rows; 255 is the largest value that reaches
            ''' the FanControlMGneu_en cast.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                Dim typedComponent As DALDARELReply = DirectCast(component, DALDARELReply)
                Dim typedvalue As FanControlMGneu_en = CType(CByte(value), FanControlMGneu_en)
                typedComponent.FanControlMGneu_en = typedvalue
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        Partial Public Class Descriptor_FanControl_RM_en
            Inherits System.ComponentModel.PropertyDescriptor

            Private lssreplay As DALDARELReply

            ''' <summary>
            ''' Uses the shared fan resources and the same data, refresh-all and caller category
            ''' attributes as the other fan descriptors.
            ''' </summary>
            Public Sub New(ByVal category As String)
                MyBase.New(My.Resources.Strings.Name_FanControl, _
                           New Attribute() { _
                                CategoryAttribute.Data, _
                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FanControl), _
                                New System.ComponentModel.CategoryAttribute(category) _
                            })
            End Sub

            ''' <summary>
            ''' Reset stays unavailable for this fan row as well.
            ''' </summary>
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

#End Region

#End Region

    End Class
End Namespace
