' Loads, checks and saves the program's preferences in the current user's registry, and shows them
' in a property grid under localized names. The constructor first sets defaults from the UI
' culture and from fixed values. GetRegEntries then replaces each default with the stored registry
' value, or writes the default back when the value is missing, so after construction every known
' entry exists in the key. Editors change the backing fields through the public properties; the
' range-checked setters keep the old value and throw on bad input, and SetRegEntries later writes
' the fields back. GetProperties builds a fresh set of nested PropertyDescriptor objects, and each
' one reads and writes one property of the Settings instance that GetPropertyOwner returns.
Imports System.ComponentModel
Namespace Protocol
''' <summary>
''' Holds the user's preferences. Every stored value lives under HKEY_CURRENT_USER\SOFTWARE\DALDAREL,
''' so each Windows user has separate settings. Edits go through the public properties, and nothing
''' is written back until SetRegEntries is called. The class supplies its own property list to the
''' property editor through ICustomTypeDescriptor, using the nested Descriptor classes for localized
''' labels.
''' </summary>
Public Class Settings
    Implements System.ComponentModel.ICustomTypeDescriptor

    Dim valSwitchDB As Fileinput
    ''' <summary>
    ''' Language choice, stored in the registry as the enum's integer value. The constructor first
    ''' sets it from the UI culture, and GetRegEntries overwrites it when a stored value exists.
    ''' </summary>
    Dim valLanguage As Lang_enum
    ''' <summary>
    ''' Saved as the text "True" or "False" under the registry name Update and exposed as
    ''' Updatemodus. The initializer value is what a first run writes to the registry.
    ''' </summary>
    Dim valUpdate As Boolean = True
    ''' <summary>
    ''' Poll interval in milliseconds, going by the range text in PollInterval. The setter accepts
    ''' 500..10000, and 3000 is the first-run default. As a Short it cannot hold anything above
    ''' 32767.
    ''' </summary>
    Dim valPolling As Short = 3000
    Dim valAutopoll As Boolean = True
    ''' <summary>
    ''' The four software fields are filled in the constructor from the build argument and the
    ''' application info. No method in this class writes them to the registry.
    ''' </summary>
    Dim valSWName As String
    Dim valSWVersion As String
    Dim valSWBuild As String
    Dim valSWPath As String
    ''' <summary>
    ''' Both IPHinweis flags are set to True in the constructor before the registry is read, so a
    ''' first run stores True for both.
    ''' </summary>
    Dim valIPHinweis As Boolean
    Dim valIPHinweis2 As Boolean
    ''' <summary>
    ''' The setter allows 1..65270; 1 is the first-run default that GetRegEntries writes when the
    ''' entry is missing.
    ''' </summary>
    Dim valsACNRange_Start As Integer = 1
    ''' <summary>
    ''' Saved as its integer value. The constructor sets it to release before GetRegEntries runs, so
    ''' release is what a missing entry receives.
    ''' </summary>
    Dim valsACNVersion As Lichtsenden.acn_version
    Dim valStartMaximized As Boolean
    Dim valStart_as_Toolwindow As Boolean
    Dim valGenerate_XML As Boolean = False
    ''' <summary>
    ''' Stored under the registry name s16bitStepsize rather than the field's own name. Its setter
    ''' allows 1..10, and the default is 1.
    ''' </summary>
    Dim val16bitStepsize As Integer = 1
    ''' <summary>
    ''' The setter allows 0..255; the default is 0.
    ''' </summary>
    Dim valDebuglevel As Integer = 0
    ''' <summary>
    ''' The setter allows 0..9999. The default is 0, which GetDefaults also restores.
    ''' </summary>
    Dim valCommunicationTimeout As Integer = 0
    Dim valRevCheck As Boolean = True
    ''' <summary>
    ''' The setter allows 3..10. The default is 5, which GetDefaults also restores.
    ''' </summary>
    Dim valTimeoutAfterPollinterval As Integer = 5
    ''' <summary>
    ''' A flag saved as "True"/"False" text like the other Booleans; False is what a first run
    ''' stores.
    ''' </summary>
    Dim valXMLIndentModus As Boolean = False


    ''' <summary>
    ''' The order of steps matters. Defaults come first so that GetRegEntries can write them for any
    ''' missing registry value. The software fields are filled afterwards because they are never
    ''' stored. The build string is kept exactly as passed.
    ''' </summary>
    Sub New(ByVal build As String)

        valSwitchDB = New Fileinput

        ' Compares the full culture name, so only de-DE selects German. For example, de-AT or
        ' de-CH fall through to English.
        If System.Globalization.CultureInfo.CurrentUICulture.ToString() = "de-DE" Then
            '' German language (Germany)
            valLanguage = Lang_enum.deutsch
        Else
            '' Some other language/culture
            valLanguage = Lang_enum.english
        End If
        ' These defaults must be in place before GetRegEntries, which writes the current field
        ' value whenever the registry lacks an entry.
        valIPHinweis = True
        valIPHinweis2 = True
        valsACNVersion = Lichtsenden.acn_version.release
        ' After this call, every field handled by GetRegEntries holds either its registry value or
        ' its default, and the key contains all of those entries.
        GetRegEntries()
        valSWName = "DALDAREL GaltaLio"
        ' Version text from the assembly info in dotted form, for example four parts such as
        ' 1.2.0.0.
        valSWVersion = My.Application.Info.Version.ToString
        valSWBuild = build
        ' Directory of the running application, taken from the application info at construction
        ' time.
        valSWPath = My.Application.Info.DirectoryPath.ToString

        ' GetRegEntries passes the stored number through Val and assigns it to the enum without a
        ' check. A stored number matching neither member therefore arrives here and is replaced by
        ' the culture default again. Only the field changes; the registry keeps the stored number
        ' until SetRegEntries runs.
        If (valLanguage <> Lang_enum.deutsch And valLanguage <> Lang_enum.english) Then
            If System.Globalization.CultureInfo.CurrentUICulture.ToString() = "de-DE" Then
                '' German language (Germany)
                valLanguage = Lang_enum.deutsch
            Else
                '' Some other language/culture
                valLanguage = Lang_enum.english
            End If
        End If
    End Sub


    ''' <summary>
    ''' Every value follows one pattern. It is read with a default of Nothing, which GetValue also
    ''' returns when the key itself is missing. On Nothing, the field's current value is written so
    ''' the entry exists next time; otherwise the text is converted back into the field. The fields
    ''' are assigned directly, not through the properties, so the setters' range checks do not apply
    ''' to loaded values.
    ''' </summary>
    Sub GetRegEntries()
        Dim strTMP As String
        ' The returned registry object is turned into a String by VB's implicit conversion, so a
        ' stored DWORD such as 1 arrives as "1".
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Language", Nothing)
        If strTMP Is Nothing Then
            ' The integer is written as a DWORD, and SetValue creates the DALDAREL key if it does
            ' not exist yet. On the next start this entry is found and the else branch runs.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Language", CInt(valLanguage))
        Else
            ' Val reads the leading number of the text, so "1" gives 1. Text without leading
            ' digits gives 0, which is then assigned to the enum as is.
            valLanguage = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Update", Nothing)
        If strTMP Is Nothing Then
            ' Booleans are saved as the strings "True" or "False" through CStr, which is a form
            ' the else branch can turn back into a Boolean.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Update", CStr(valUpdate))
        Else
            ' The implicit String-to-Boolean conversion accepts "True" or "False" in any letter
            ' case, and numeric text where 0 means False. Any other text raises
            ' InvalidCastException, which propagates out of GetRegEntries and the constructor.
            valUpdate = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Polling", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Polling", valPolling)
        Else
            ' Val returns a Double that is narrowed into the Short field. A stored 3000 gives
            ' 3000, but a stored value above 32767 raises OverflowException.
            valPolling = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "IPHinweis", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "IPHinweis", CStr(valIPHinweis))
        Else
            ' Read back with the same Boolean conversion as Update, so "False" in the registry
            ' turns off the True set by the constructor.
            valIPHinweis = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "IPHinweis2", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "IPHinweis2", CStr(valIPHinweis2))
        Else
            valIPHinweis2 = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Autopoll", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Autopoll", CStr(valAutopoll))
        Else
            valAutopoll = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StartMaximized", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StartMaximized", CStr(valStartMaximized))
        Else
            ' StartMaximized and the flags after it default to False (their field default) when
            ' missing, so a first run stores "False".
            valStartMaximized = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Generate_XML", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Generate_XML", CStr(valGenerate_XML))
        Else
            valGenerate_XML = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Start_as_Toolwindow", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Start_as_Toolwindow", CStr(valStart_as_Toolwindow))
        Else
            valStart_as_Toolwindow = strTMP
        End If
        ' Taken through Val without the 1..65270 check that the setter applies, so a registry
        ' value outside that range is kept unchanged.
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "sACNRange_Start", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "sACNRange_Start", valsACNRange_Start)
        Else
            valsACNRange_Start = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "sACNVersion", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "sACNVersion", CInt(valsACNVersion))
        Else
            ' Same number-to-enum path as Language. Val gives a Double, which is narrowed into
            ' Lichtsenden.acn_version.
            valsACNVersion = Val(strTMP)
        End If
        ' The registry name carries an s prefix that the field lacks. SetRegEntries uses the same
        ' name so that loading and saving meet on one entry.
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "s16bitStepsize", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "s16bitStepsize", val16bitStepsize)
        Else
            val16bitStepsize = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DebugLevel", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DebugLevel", valDebuglevel)
        Else
            ' Like the other numeric entries, a missing value is written as a DWORD, and a present
            ' one is read back through the text form and Val.
            valDebuglevel = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "RevCheck", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "RevCheck", CStr(valRevCheck))
        Else
            valRevCheck = strTMP
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "CommunicationTimeout", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "CommunicationTimeout", valCommunicationTimeout)
        Else
            ' A value of 0 is valid both here and in the setter. It is also what Val returns for
            ' text that does not start with a number.
            valCommunicationTimeout = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "TimeoutAfterPollinterval", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "TimeoutAfterPollinterval", valTimeoutAfterPollinterval)
        Else
            ' A stored value outside 3..10 is accepted here, because only the property setter
            ' checks that range.
            valTimeoutAfterPollinterval = Val(strTMP)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "XMLIndentModus", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "XMLIndentModus", CStr(valXMLIndentModus))
        Else
            valXMLIndentModus = strTMP
        End If
        ' StrIP and StrSubn are only created, as empty text, when absent. Their contents are not
        ' loaded into any field of this class, and SetRegEntries does not write them, so whatever
        ' is stored there survives a save.
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", String.Empty)
        End If
        strTMP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", Nothing)
        If strTMP Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Registry entry LightIP, for runs where the gateways sit on this machine (127.x): light
    ''' frames go to this address instead of the Art-Net broadcasts 2.255.255.255/10.255.255.255
    ''' and the sACN groups 239.255.x.y. Read on each use and never created: Nothing when absent.
    ''' </summary>
    Public ReadOnly Property LightIP() As String
        Get
            ' Read straight from the registry on every access, so a change made outside the
            ' program takes effect at the next read without reloading the settings.
            Dim s As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "LightIP", Nothing)
            Return If(s = "", Nothing, s)
        End Get
    End Property

    ''' <summary>
    ''' Writes, under the same value names and in the same forms, every field that GetRegEntries
    ''' loads: integers for numbers and enums, "True"/"False" text for flags. Stored values are
    ''' overwritten. StrIP, StrSubn, LightIP and the software fields are left untouched.
    ''' </summary>
    Sub SetRegEntries()
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Language", CInt(valLanguage))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Update", CStr(valUpdate))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Polling", valPolling)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "IPHinweis", CStr(valIPHinweis))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "IPHinweis2", CStr(valIPHinweis2))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Autopoll", CStr(valAutopoll))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StartMaximized", CStr(valStartMaximized))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Generate_XML", CStr(valGenerate_XML))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Start_as_Toolwindow", CStr(valStart_as_Toolwindow))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "sACNRange_Start", valsACNRange_Start)
        ' The enum is written as its integer, the form that GetRegEntries reads back with Val.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "sACNVersion", CInt(valsACNVersion))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "s16bitStepsize", val16bitStepsize)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DebugLevel", valDebuglevel)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "RevCheck", CStr(valRevCheck))
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "CommunicationTimeout", valCommunicationTimeout)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "TimeoutAfterPollinterval", valTimeoutAfterPollinterval)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "XMLIndentModus", CStr(valXMLIndentModus))
    End Sub

    ''' <summary>
    ''' The attributes on these public properties carry empty text. A property grid asking this
    ''' object does not show them, because GetProperties returns its own descriptors, which take
    ''' name, description and category from the resources.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property StartMaximized() As Boolean
        Get
            Return Me.valStartMaximized
        End Get
        Set(ByVal value As Boolean)
            ' This flag has no validation, so any Boolean is kept in memory until SetRegEntries
            ' stores it.
            Me.valStartMaximized = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property Start_as_Toolwindow() As Boolean
        Get
            Return Me.valStart_as_Toolwindow
        End Get
        Set(ByVal value As Boolean)
            Me.valStart_as_Toolwindow = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property IPHinweis() As Boolean
        Get
            Return Me.valIPHinweis
        End Get
        Set(ByVal value As Boolean)
            ' Like the other plain flags, the new value lives only in memory until SetRegEntries
            ' runs.
            Me.valIPHinweis = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property IPHinweis2() As Boolean
        Get
            Return Me.valIPHinweis2
        End Get
        Set(ByVal value As Boolean)
            Me.valIPHinweis2 = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property Autopoll() As Boolean
        Get
            Return Me.valAutopoll
        End Get
        Set(ByVal value As Boolean)
            Me.valAutopoll = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property Language() As Lang_enum
        Get
            Return Me.valLanguage
        End Get
        Set(ByVal value As Lang_enum)
            ' There is no check here, so a Lang_enum value outside the declared members is also
            ' kept. The constructor's fallback only runs at construction.
            Me.valLanguage = value
        End Set
    End Property

    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property Generate_XML() As Boolean
        Get
            Return Me.valGenerate_XML
        End Get
        Set(ByVal value As Boolean)
            Me.valGenerate_XML = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property RevCheck() As Boolean
        Get
            Return Me.valRevCheck
        End Get
        Set(ByVal value As Boolean)
            Me.valRevCheck = value
        End Set
    End Property
    ''' <summary>
    ''' The public name Updatemodus differs from both the field valUpdate and the registry name
    ''' Update. Descriptor_Update binds to this property name.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property Updatemodus() As Boolean
        Get
            Return Me.valUpdate
        End Get
        Set(ByVal value As Boolean)
            Me.valUpdate = value
        End Set
    End Property

    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property PollInterval() As Short
        Get
            Return Me.valPolling
        End Get
        Set(ByVal value As Short)
            ' Each range-checked setter follows the same steps: keep the old value, store the new
            ' one, test the field, and on failure put the old value back before throwing. A failed
            ' set therefore leaves the previous value in place. Example: with 3000 stored, setting
            ' 200 fails the test 200 < 500, the field returns to 3000, and
            ' ArgumentOutOfRangeException is thrown.
            Dim strTMP As Short
            strTMP = valPolling
            Me.valPolling = value
            ' Both bounds are inclusive: 500 and 10000 pass, while 499 and 10001 fail. The
            ' non-short-circuit Or evaluates both comparisons, which makes no difference to the
            ' result.
            If valPolling < 500 Or valPolling > 10000 Then
                valPolling = strTMP
                ' The first argument is the localized property name, used as the parameter name.
                ' The second is the localized "allowed values" text followed by the range, here
                ' 500..10000ms.
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Pollinterval, My.Resources.Strings.Str_Erlaubte_Werte & "500..10000ms")
            End If
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property sACNRange_Start() As Integer
        Get
            Return Me.valsACNRange_Start
        End Get
        Set(ByVal value As Integer)
            Dim strTMP As Integer
            strTMP = valsACNRange_Start
            Me.valsACNRange_Start = value
            ' Example: 65270 passes, while 65271 or 0 restores the previous start value and
            ' throws.
            If valsACNRange_Start < 1 Or valsACNRange_Start > 65270 Then
                valsACNRange_Start = strTMP
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_sACNRange_Start, My.Resources.Strings.Str_Erlaubte_Werte & "1..65270")
            End If
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property sACNVersion() As Lichtsenden.acn_version
        Get
            Return Me.valsACNVersion
        End Get
        Set(ByVal value As Lichtsenden.acn_version)
            Me.valsACNVersion = value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property s16bitStepsize() As Integer
        Get
            Return Me.val16bitStepsize
        End Get
        Set(ByVal value As Integer)
            Dim strTMP As Integer
            strTMP = val16bitStepsize
            Me.val16bitStepsize = value
            ' Example: with 1 stored, setting 10 keeps 10, and setting 11 restores 1 and throws.
            If val16bitStepsize < 1 Or val16bitStepsize > 10 Then
                val16bitStepsize = strTMP
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_16bitStepsize, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
            End If
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property Debuglevel() As Integer
        Get
            Return Me.valDebuglevel
        End Get
        Set(ByVal value As Integer)
            Dim strTMP As Integer
            strTMP = valDebuglevel
            Me.valDebuglevel = value
            ' Negative values are rejected as well as those above 255, so the field always stays
            ' within one unsigned byte's range after a set.
            If valDebuglevel < 0 Or valDebuglevel > 255 Then
                valDebuglevel = strTMP
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Debuglevel, My.Resources.Strings.Str_Erlaubte_Werte & "0..255")
            End If
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property CommunicationTimeout() As Integer
        Get
            Return Me.valCommunicationTimeout
        End Get
        Set(ByVal value As Integer)
            Dim strTMP As Integer
            strTMP = valCommunicationTimeout
            Me.valCommunicationTimeout = value
            ' 0 is accepted and is the default; 10000 is the first rejected value above the range.
            If valCommunicationTimeout < 0 Or valCommunicationTimeout > 9999 Then
                valCommunicationTimeout = strTMP
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_CommunicationTimeout, My.Resources.Strings.Str_Erlaubte_Werte & "0..9999")
            End If
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property TimeoutAfterPollinterval() As Integer
        Get
            Return Me.valTimeoutAfterPollinterval
        End Get
        Set(ByVal value As Integer)
            Dim strTMP As Integer
            strTMP = valTimeoutAfterPollinterval
            Me.valTimeoutAfterPollinterval = value
            ' The default 5 lies inside 3..10. Setting 2 or 11 keeps the previous value and
            ' throws.
            If valTimeoutAfterPollinterval < 3 Or valTimeoutAfterPollinterval > 10 Then
                valTimeoutAfterPollinterval = strTMP
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TimeoutAfterPollinterval, My.Resources.Strings.Str_Erlaubte_Werte & "3..10")
            End If
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute(""),
    System.ComponentModel.CategoryAttribute(""),
    System.ComponentModel.Browsable(True)>
    Public Property XMLIndentModus() As Boolean
        Get
            Return Me.valXMLIndentModus
        End Get
        Set(ByVal value As Boolean)
            ' An unchecked flag; its descriptor is the last one added to GetProperties.
            Me.valXMLIndentModus = value
        End Set
    End Property

    ''' <summary>
    ''' Category name of the RM port output rows in the property grid.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property Name_MA() As String
        Get
            ' Fixed text that does not depend on the language setting. Browsable(False) keeps it
            ' out of reflection-based property lists, and GetProperties does not add it either.
            Return "MA"
        End Get
    End Property

    ''' <summary>
    ''' Restores six fields: Language from the UI culture, plus Updatemodus, PollInterval,
    ''' sACNRange_Start, CommunicationTimeout and TimeoutAfterPollinterval to their
    ''' field-initializer values. Every other field keeps its current value. Nothing reaches the
    ''' registry until SetRegEntries is called.
    ''' </summary>
    Sub GetDefaults()
        ' Uses the same de-DE test as the constructor, so a reset gives the same language a first
        ' run would.
        If System.Globalization.CultureInfo.CurrentUICulture.ToString() = "de-DE" Then
            '' German language (Germany)
            valLanguage = Lang_enum.deutsch
        Else
            '' Some other language/culture
            valLanguage = Lang_enum.english
        End If
        valUpdate = True
        valPolling = 3000
        valsACNRange_Start = 1
        valCommunicationTimeout = 0
        valTimeoutAfterPollinterval = 5
    End Sub

    ''' <summary>
    ''' Each pass-through member calls TypeDescriptor with noCustomTypeDesc set to True. This makes
    ''' TypeDescriptor inspect the type by reflection instead of calling back into this
    ''' ICustomTypeDescriptor, which would otherwise recurse into the same method.
    ''' </summary>
    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return (System.ComponentModel.TypeDescriptor.GetAttributes(Me, True))
    End Function

    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return (System.ComponentModel.TypeDescriptor.GetClassName(Me, True))
    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return (System.ComponentModel.TypeDescriptor.GetComponentName(Me, True))
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        ' The converter is found by reflection on the class, ignoring the property list that
        ' GetProperties builds.
        Return (System.ComponentModel.TypeDescriptor.GetConverter(Me, True))
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return (System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True))
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return (System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True))
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return (System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True))
    End Function

    Public Overloads Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        ' Events are reported by reflection only; none of the custom descriptors here deal with
        ' events.
        Return (System.ComponentModel.TypeDescriptor.GetEvents(Me, True))
    End Function

    Public Overloads Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return (System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True))
    End Function

    Public Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Passing Nothing makes both overloads return the same list, since the filter argument is
        ' not used.
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Builds a new collection and new descriptors on every call, so names and descriptions are
    ''' read from the resources at that moment, in the current UI culture. The attributes filter is
    ''' not applied. The order of the sixteen Add calls is the order of the collection.
    ''' </summary>
    Public Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Passing Nothing creates an empty, writable collection that the Add calls below fill.
        Dim prop1 As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        prop1.Add(New Descriptor_Language)
        prop1.Add(New Descriptor_RevCheck)
        prop1.Add(New Descriptor_Autopoll)
        prop1.Add(New Descriptor_PollInterval)
        prop1.Add(New Descriptor_TimeoutAfterPollinterval)
        prop1.Add(New Descriptor_IPHinweis2)
        prop1.Add(New Descriptor_Update)
        prop1.Add(New Descriptor_sACNRange_Start)
        prop1.Add(New Descriptor_sACNVersion)
        prop1.Add(New Descriptor_16bitStepsize)
        prop1.Add(New Descriptor_Debuglevel)
        prop1.Add(New Descriptor_StartMaximized)
        prop1.Add(New Descriptor_Start_as_Toolwindow)
        prop1.Add(New Descriptor_Generate_XML)
        prop1.Add(New Descriptor_XMLIndentModus)
        prop1.Add(New Descriptor_CommunicationTimeout)
        ' Assigning to the function name sets the return value, the same as Return prop1.
        GetProperties = prop1
    End Function

    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' Returning Me tells the grid that this Settings object is the component passed to each
        ' descriptor's GetValue and SetValue, which is why their CType(component, Settings) casts
        ' succeed.
        Return Me
    End Function

    ''' <summary>
    ''' Each nested descriptor follows one pattern. The constructor supplies the localized display
    ''' name and attributes. GetValue and SetValue cast the component to Settings and go through its
    ''' public property, so grid edits meet the same range checks and exceptions as code does.
    ''' RefreshPropertiesAttribute(All) asks the grid to re-read every row after a change.
    ''' </summary>
    Class Descriptor_IPHinweis
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' The display name is the resource text for the current UI culture when the descriptor
            ' is created, not the property's code name.
            MyBase.New(My.Resources.Strings.Name_IPHinweis,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_IPHinweis),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        ''' <summary>
        ''' CanResetValue returns False and ResetValue is empty, so the grid offers no reset for
        ''' this row.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the Boolean boxed as Object, matching PropertyType.
            Return CType(component, Settings).IPHinweis
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CType converts the incoming object to Boolean. An object that cannot convert raises
            ' InvalidCastException before the property is touched.
            CType(component, Settings).IPHinweis = CType(value, Boolean)
        End Sub
        ''' <summary>
        ''' Returning False reports that the value does not differ from a default. Designers then do
        ''' not persist it, and a property grid does not show it in bold.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_IPHinweis2
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Takes its display name and description from resources when constructed, like every
            ' descriptor here.
            MyBase.New(My.Resources.Strings.Name_IPHinweis,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_IPHinweis),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads IPHinweis2 through the public property; this is the IPHinweis row that
            ' GetProperties lists.
            Return CType(component, Settings).IPHinweis2
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes through the public IPHinweis2 property, so the change stays in memory until
            ' SetRegEntries.
            CType(component, Settings).IPHinweis2 = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_Autopoll
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' The Autopoll row is labelled with Name_Autopoll and described with
            ' Description_Autopoll, both resolved at construction.
            MyBase.New(My.Resources.Strings.Name_Autopoll,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_Autopoll),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).Autopoll
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Autopoll has no range check, so this assignment cannot throw once the value has
            ' converted to Boolean.
            CType(component, Settings).Autopoll = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_StartMaximized
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the StartMaximized row. It sits in the same localized category,
            ' Str_Einstellungen, as every other row.
            MyBase.New(My.Resources.Strings.Name_StartMaximized,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_StartMaximized),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).StartMaximized
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Goes through the public property, so a grid edit and a code edit update the same
            ' field.
            CType(component, Settings).StartMaximized = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_Start_as_Toolwindow
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the Start_as_Toolwindow row from resources.
            MyBase.New(My.Resources.Strings.Name_Start_as_Toolwindow,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_Start_as_Toolwindow),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).Start_as_Toolwindow
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Like the other flag rows, the stored value changes only in memory.
            CType(component, Settings).Start_as_Toolwindow = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_Language
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Uses Str_Sprache as both the display name and the description text.
            MyBase.New(My.Resources.Strings.Str_Sprache,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Str_Sprache),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).Language
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' With an enum PropertyType, the grid's enum converter lists the member names as
                ' choices, and SetValue receives a Lang_enum value.
                Return GetType(Lang_enum)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' No range check runs here; any Lang_enum value is kept as given.
            CType(component, Settings).Language = CType(value, Lang_enum)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_Generate_XML
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Uses Str_Generate_XML as both the display name and the description.
            MyBase.New(My.Resources.Strings.Str_Generate_XML,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Str_Generate_XML),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).Generate_XML
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the Generate_XML flag, which SetRegEntries later saves as "True"/"False".
            CType(component, Settings).Generate_XML = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_RevCheck
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the RevCheck row from Name_RevCheck and Description_RevCheck.
            MyBase.New(My.Resources.Strings.Name_RevCheck,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_RevCheck),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).RevCheck
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' RevCheck defaults to True, and a grid edit here changes only the field until saved.
            CType(component, Settings).RevCheck = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_Update
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' The row label comes from Name_Update, while the value it shows is the Updatemodus
            ' property.
            MyBase.New(My.Resources.Strings.Name_Update,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_Update),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Bound to Updatemodus, which reads valUpdate, the field saved under the registry name
            ' Update.
            Return CType(component, Settings).Updatemodus
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Settings).Updatemodus = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_PollInterval
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            MyBase.New(My.Resources.Strings.Name_Pollinterval,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_Pollinterval),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).PollInterval
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' Short must match the property's type, so the grid converts typed text to Short.
                ' Text above 32767 fails at that conversion, before the setter runs.
                Return GetType(Short)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The setter's range check applies here. Example: entering 200 restores the previous
            ' interval and throws ArgumentOutOfRangeException out of SetValue.
            CType(component, Settings).PollInterval = CType(value, Short)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_sACNRange_Start
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            MyBase.New(My.Resources.Strings.Name_sACNRange_Start,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_sACNRange_Start),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).sACNRange_Start
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' Integer matches sACNRange_Start, so the grid converts input to Integer before
                ' SetValue.
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Values outside 1..65270 make the setter restore the old start and throw, and the
            ' exception leaves SetValue.
            CType(component, Settings).sACNRange_Start = CType(value, Integer)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_sACNVersion
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            MyBase.New(My.Resources.Strings.Name_sACNVersion,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_sACNVersion),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).sACNVersion
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' The enum type gives this row a choice list of the Lichtsenden.acn_version member
                ' names.
                Return GetType(Lichtsenden.acn_version)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' No check follows in the property, so any acn_version value is stored.
            CType(component, Settings).sACNVersion = CType(value, Lichtsenden.acn_version)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_16bitStepsize
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the step-size row from Name_16bitStepsize and Description_16bitStepsize.
            MyBase.New(My.Resources.Strings.Name_16bitStepsize,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_16bitStepsize),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).s16bitStepsize
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Routed through the setter, so only 1..10 is kept. Example: 0 restores the previous
            ' step size and throws.
            CType(component, Settings).s16bitStepsize = CType(value, Integer)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_Debuglevel
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the debug-level row from resources.
            MyBase.New(My.Resources.Strings.Name_Debuglevel,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_Debuglevel),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).Debuglevel
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The setter rejects values outside 0..255 and keeps the previous level.
            CType(component, Settings).Debuglevel = CType(value, Integer)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_CommunicationTimeout
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the communication-timeout row from resources.
            MyBase.New(My.Resources.Strings.Name_CommunicationTimeout,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_CommunicationTimeout),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).CommunicationTimeout
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The setter accepts 0..9999. Example: 10000 restores the previous timeout and throws.
            CType(component, Settings).CommunicationTimeout = CType(value, Integer)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Class Descriptor_TimeoutAfterPollinterval
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the TimeoutAfterPollinterval row from resources.
            MyBase.New(My.Resources.Strings.Name_TimeoutAfterPollinterval,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_TimeoutAfterPollinterval),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).TimeoutAfterPollinterval
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The setter accepts 3..10, so entering the default 5 passes and 2 is rejected with
            ' the old value kept.
            CType(component, Settings).TimeoutAfterPollinterval = CType(value, Integer)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_XMLIndentModus
        Inherits System.ComponentModel.PropertyDescriptor
        Sub New()
            ' Labels the XMLIndentModus row from Name_XMLIndentModus and
            ' Description_XMLIndentModus.
            MyBase.New(My.Resources.Strings.Name_XMLIndentModus,
                       New Attribute() {CategoryAttribute.Data,
                       New RefreshPropertiesAttribute(RefreshProperties.All),
                       New DescriptionAttribute(My.Resources.Strings.Description_XMLIndentModus),
                       New CategoryAttribute(My.Resources.Strings.Str_Einstellungen)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Settings)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Settings).XMLIndentModus
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Boolean)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the unchecked XMLIndentModus flag through its public property; only
            ' SetRegEntries saves it.
            CType(component, Settings).XMLIndentModus = CType(value, Boolean)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
End Class
End Namespace
