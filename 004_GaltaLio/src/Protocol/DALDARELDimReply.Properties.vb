Imports GaltaLio.Group
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Protocol

    Partial Public Class DALDARELDimReply
        Implements ICustomTypeDescriptor



        Public Property [Line_Max_Current1WM]() As Byte
            Get
                Return Me.valLine_Max_Current1
            End Get
            Set(ByVal Value As Byte)
                ' The exception's parameter name carries the localized display name with the phase
                ' and unit. Its message carries the allowed range as text, so the rejected value,
                ' the name and the range all appear in the error text.
                If Value < 0 Or Value > 104 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " L1 (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..104")
                Me.valLine_Max_Current1 = Value
            End Set
        End Property

        Public Property [Line_Max_Current2]() As Byte
            Get
                Return Me.valLine_Max_Current2
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 80 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " L2 (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..80")
                Me.valLine_Max_Current2 = Value
            End Set
        End Property

        ''' <summary>
        ''' Line_Max_Current2 reads and writes the same field, so the allowed range depends on which
        ''' setter stores the value. For example, 100 is accepted here, and Line_Max_Current2 then
        ''' returns 100 even though its own setter allows only 0..80.
        ''' </summary>
        Public Property [Line_Max_Current2WM]() As Byte
            Get
                Return Me.valLine_Max_Current2
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 104 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " L2 (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..104")
                Me.valLine_Max_Current2 = Value
            End Set
        End Property

        Public Property [Line_Max_Current3]() As Byte
            Get
                Return Me.valLine_Max_Current3
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 80 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " L3 (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..80")
                Me.valLine_Max_Current3 = Value
            End Set
        End Property

        ''' <summary>
        ''' This property shares valLine_Max_Current3 with Line_Max_Current3, just as the L2 pair
        ''' shares its field. A value stored here up to 104 is returned unchanged through the 0..80
        ''' property.
        ''' </summary>
        Public Property [Line_Max_Current3WM]() As Byte
            Get
                Return Me.valLine_Max_Current3
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 104 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " L3 (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..104")
                Me.valLine_Max_Current3 = Value
            End Set
        End Property

        Public Property [Sum_Max_Current]() As Byte
            Get
                Return Me.valSum_Max_Current
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 240 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..240")
                Me.valSum_Max_Current = Value
            End Set
        End Property

        Public Property [Sum_Max_CurrentWM]() As Integer
            Get
                Return Me.valSum_Max_CurrentWM
            End Get
            Set(ByVal Value As Integer)
                ' Unlike most limits here, the lower bound is not zero. The field starts at 0,
                ' which this setter would reject, so the getter can return a value outside 57..312
                ' until a value has been assigned.
                If Value < 57 Or Value > 312 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " (A)", Value, My.Resources.Strings.Str_Erlaubte_Werte & "57..312")
                Me.valSum_Max_CurrentWM = Value
            End Set
        End Property

        Public Property [Line_Volt_Cal1]() As Integer
            Get
                Return Me.valLine_Volt_Cal1
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value > 9999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Volt_Cal & " L1", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9999")
                Me.valLine_Volt_Cal1 = Value
            End Set
        End Property

        Public Property [Line_Volt_Cal2]() As Integer
            Get
                Return Me.valLine_Volt_Cal2
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value > 9999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Volt_Cal & " L2", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9999")
                Me.valLine_Volt_Cal2 = Value
            End Set
        End Property

        Public Property [Line_Volt_Cal3]() As Integer
            Get
                Return Me.valLine_Volt_Cal3
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value > 9999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Volt_Cal & " L3", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9999")
                Me.valLine_Volt_Cal3 = Value
            End Set
        End Property

        Public Property [Err_Mask]() As Byte
            Get
                Return Me.valErr_Mask
            End Get
            Set(ByVal Value As Byte)
                ' Every Byte value is accepted here without a range check.
                Me.valErr_Mask = Value
            End Set
        End Property

        Public Property [Err_Inv]() As Byte
            Get
                Return Me.valErr_Inv
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Inv, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
                Me.valErr_Inv = Value
            End Set
        End Property

        Public Property [Channel_Max_Current]() As Byte
            Get
                Return Me.valChannel_Max_Current
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 32 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Channel_Max_Current, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..32")
                Me.valChannel_Max_Current = Value
            End Set
        End Property

        Public Property [Current_Offset_Calibration]() As anaus
            Get
                Return Me.valCurrent_Offset_Calibration
            End Get
            Set(ByVal Value As anaus)
                Me.valCurrent_Offset_Calibration = Value
            End Set
        End Property

        Public Property [Current_Offset_Calibration_en]() As onoff
            Get
                Return Me.valCurrent_Offset_Calibration_en
            End Get
            Set(ByVal Value As onoff)
                Me.valCurrent_Offset_Calibration_en = Value
            End Set
        End Property

        Public Property [SyncTime]() As Integer
            Get
                Return Me.valSyncTime
            End Get
            Set(ByVal Value As Integer)
                ' The upper limit of 175 is enforced only when this setter is used. The field
                ' itself starts at 0, which lies inside the range.
                If Value < 0 Or Value > 175 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_SyncTime, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..175")
                Me.valSyncTime = Value
            End Set
        End Property

        Public Property [JitterTime]() As Integer
            Get
                Return Me.valJitterTime
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_JitterTime, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
                Me.valJitterTime = Value
            End Set
        End Property

        Public Property [BypassTime]() As Integer
            Get
                Return Me.valBypassTime
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Or Value > 30000 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_BypassTime, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..30000")
                Me.valBypassTime = Value
            End Set
        End Property

        Public Property [BypassLevel]() As Integer
            Get
                Return Me.valBypassLevel
            End Get
            Set(ByVal Value As Integer)
                ' The lower bound of 50 means the initial field value of 0 is outside the accepted
                ' range until this setter runs.
                If Value < 50 Or Value > 16384 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_BypassLevel, Value, My.Resources.Strings.Str_Erlaubte_Werte & "50..16384")
                Me.valBypassLevel = Value
            End Set
        End Property

        Public ReadOnly Property [Line_Voltage1]() As String
            Get
                ' The raw voltage is in tenths of a volt: 2304 gives "230,4 V". The decimal comma
                ' is written literally, so the text does not follow the current culture.
                Return valLine_Voltage1 \ 10 & "," & valLine_Voltage1 Mod 10 & " V"
            End Get
        End Property

        Public ReadOnly Property [Line_Voltage2]() As String
            Get
                Return valLine_Voltage2 \ 10 & "," & valLine_Voltage2 Mod 10 & " V"
            End Get
        End Property

        Public ReadOnly Property [Line_Voltage3]() As String
            Get
                Return valLine_Voltage3 \ 10 & "," & valLine_Voltage3 Mod 10 & " V"
            End Get
        End Property

        Public ReadOnly Property [Line_Freq1]() As String
            Get
                ' The raw frequency is in thousandths of a hertz and is shown with two decimals.
                ' The third digit is cut off, not rounded: 50123 gives "50,12 Hz" and 50129 gives
                ' "50,12 Hz" as well. Assigning the Integer result to a String relies on implicit
                ' conversion, so Option Strict On would reject these lines.
                Dim intSS As String = CInt(valLine_Freq1 \ 1000)
                Dim ss As String = CInt((valLine_Freq1 Mod 1000) \ 10)
                ' The zero keeps small hundredths in the right place. 50045 yields 4 here, which
                ' becomes "04", giving "50,04 Hz". Without the padding it would read "50,4 Hz",
                ' which is ten times too large in the fraction.
                If ss.Length < 2 Then ss = "0" & ss
                Return intSS & "," & ss & " Hz"
            End Get
        End Property

        Public ReadOnly Property [Line_Freq2]() As String
            Get
                Dim intSS As String = CInt(valLine_Freq2 \ 1000)
                Dim ss As String = CInt((valLine_Freq2 Mod 1000) \ 10)
                If ss.Length < 2 Then ss = "0" & ss
                Return intSS & "," & ss & " Hz"
            End Get
        End Property

        Public ReadOnly Property [Line_Freq3]() As String
            Get
                Dim intSS As String = CInt(valLine_Freq3 \ 1000)
                Dim ss As String = CInt((valLine_Freq3 Mod 1000) \ 10)
                If ss.Length < 2 Then ss = "0" & ss
                Return intSS & "," & ss & " Hz"
            End Get
        End Property

        Public ReadOnly Property [Input_Current1]() As String
            Get
                ' The raw current is in tenths of an ampere: 157 gives "15,7 A" and 5 gives "0,5
                ' A". The separator is a fixed comma, as for the voltages.
                Return valInput_Current1 \ 10 & "," & valInput_Current1 Mod 10 & " A"
            End Get
        End Property

        Public ReadOnly Property [Input_Current2]() As String
            Get
                Return valInput_Current2 \ 10 & "," & valInput_Current2 Mod 10 & " A"
            End Get
        End Property

        Public ReadOnly Property [Input_Current3]() As String
            Get
                Return valInput_Current3 \ 10 & "," & valInput_Current3 Mod 10 & " A"
            End Get
        End Property

        Public ReadOnly Property [Input_Current4]() As String
            Get
                Return valInput_Current4 \ 10 & "," & valInput_Current4 Mod 10 & " A"
            End Get
        End Property

        Public Property [Joinbits]() As Byte
            Get
                Return Me.valjoinbits
            End Get
            Set(ByVal Value As Byte)
                ' Every Byte value is accepted here without a range check.
                Me.valjoinbits = Value
            End Set
        End Property

        Public Property [DimmerReply]() As DALDARELDimReplyChan()
            Get
                Return Me.valDimmer
            End Get
            Set(ByVal Value As DALDARELDimReplyChan())
                ' The array reference is stored as given and not copied, so later changes to the
                ' caller's array elements show through this property. A Nothing value is stored as
                ' well.
                Me.valDimmer = Value
            End Set
        End Property

        Public Property [RelayReply]() As DALDARELRelReplyChan()
            Get
                Return Me.valRelay
            End Get
            Set(ByVal Value As DALDARELRelReplyChan())
                Me.valRelay = Value
            End Set
        End Property

        Public Property [DimmerReplyWM]() As DALDARELDimReplyChanWM()
            Get
                Return Me.valDimmerWM
            End Get
            Set(ByVal Value As DALDARELDimReplyChanWM())
                Me.valDimmerWM = Value
            End Set
        End Property

        Public Property [OptionRelay]() As DALDARELDimReplyRel()
            Get
                Return Me.valOptRel
            End Get
            Set(ByVal Value As DALDARELDimReplyRel())
                Me.valOptRel = Value
            End Set
        End Property

        Public Property [LocalIP]() As Net.IPAddress
            Get
                Return Me.valLocalIP
            End Get
            Set(ByVal Value As Net.IPAddress)
                ' The address object is stored as given, and Nothing is accepted.
                Me.valLocalIP = Value
            End Set
        End Property

#Region "Interface"
        ''' <summary>
        ''' Gets a collection of attributes.
        ''' </summary>
        ''' <returns>An <see cref="AttributeCollection"/> containing the attributes. </returns>
        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            ' Passing True makes TypeDescriptor skip this object's own ICustomTypeDescriptor
            ' implementation. Without it, each of these methods would call back into itself until
            ' the stack overflows. The same argument is needed in every method of this region.
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function
        ''' <summary>
        ''' Gets the class name of the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>The class name of the object, or null if the class does not have a name. </returns>
        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function
        ''' <summary>
        ''' Gets the name of the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>The name of the object, or null if the object does not have a name. </returns>
        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function
        ''' <summary>
        ''' Gets a type converter for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>A <see cref="T:System.ComponentModel.TypeConverter" /> that is the converter for this object, or null if there is no <see cref="T:System.ComponentModel.TypeConverter" /> for this object. </returns>
        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function
        ''' <summary>
        ''' Gets the default event for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>An <see cref="T:System.ComponentModel.EventDescriptor" /> that represents the default event for this object, or null if this object does not have events. </returns>
        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        ''' <summary>
        ''' Gets the default property for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>A <see cref="T:System.ComponentModel.PropertyDescriptor" /> that represents the default property for this object, or null if this object does not have properties. </returns>
        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return TypeDescriptor.GetDefaultProperty(Me, True)
        End Function

        ''' <summary>
        ''' Gets an editor of the specified type for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <param name="editorBaseType">A <see cref="T:System.Type" /> that represents the editor for this object.</param>
        ''' <returns>An <see cref="T:System.Object" /> of the specified type that is the editor for this object, or null if the editor cannot be found. </returns>
        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        ''' <summary>
        ''' Gets the events for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>An <see cref="T:System.ComponentModel.EventDescriptorCollection" /> that represents the events for this component instance. </returns>
        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        ''' <summary>
        ''' Gets the events for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents, using the specified attribute array as a filter.
        ''' </summary>
        ''' <param name="attributes">An array of type <see cref="T:System.Attribute" /> that is used as a filter.</param>
        ''' <returns>An <see cref="T:System.ComponentModel.EventDescriptorCollection" /> that represents the filtered events for this component instance. </returns>
        Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        ''' <summary>
        ''' Gets the properties for the component instance that the <see cref="T:System.ComponentModel.ICustomTypeDescriptor" /> represents.
        ''' </summary>
        ''' <returns>A <see cref="T:System.ComponentModel.PropertyDescriptorCollection" /> that represents the properties for this component instance. </returns>
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            ' Passing Nothing applies no attribute filter. A property grid therefore receives the
            ' same property set whether it calls this overload or the filtered one.
            Return Me.GetProperties(Nothing)
        End Function


#End Region

    End Class

End Namespace
