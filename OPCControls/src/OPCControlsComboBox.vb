Imports OPCSystemsInterface.ModuleOPCSystems

<ToolboxBitmap(GetType(System.Windows.Forms.ComboBox))> _
Partial Public Class OPCControlsComboBox

    '=============================Properties ============================

#Region "Variable Declarations"

    'OPC Systems Required Properties
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set True by StartRuntime only after a non-empty path list has been registered. UpdateValues
    ''' drops every update while it is False, so callbacks that arrive before registration never
    ''' touch the control, and nothing in this class sets it back to False.
    ''' </summary>
    Private m_InRuntime As Boolean
    ''' <summary>
    ''' Backs SetValueOPCSystems. SelectedIndexChanged writes the chosen index back only when this
    ''' is True and a SelectedIndex tag path is set; no other code in this class reads it.
    ''' </summary>
    Private m_SetValue As Boolean = False
    ''' <summary>
    ''' Write-back gate, separate from the user switch above. It is cleared while code assigns
    ''' SelectedIndex, so the SelectedIndexChanged handler does not send that assignment to the tag.
    ''' Init sets it True, the SelectedIndex tag-path setter clears it when the path changes, and
    ''' SetFinalValues clears it around each index update and sets it True again at the end of that
    ''' block.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False
    ''' <summary>
    ''' These four settings are read only in SelectedIndexChanged. When the flag is True, the
    ''' description, priority and group go to WriteTags as one-element arrays next to the single tag
    ''' and value. Otherwise the plain WriteTags call is used and the other three are ignored.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    Private m_SetValueOperatorEventGroup As String = "Operator Events"

    'OPCControlsComboBox Variables
    Private m_SelectedIndexTagPath As String = ""
    ''' <summary>
    ''' Index shown when the SelectedIndex tag has bad quality, holds a type that is not supported,
    ''' or gives a value that cannot be converted or applied. It is also used when the tag path
    ''' changes at runtime and when LostFocus has no good value to restore.
    ''' </summary>
    Private m_SelectedIndexBadQualityIndex As Integer = 0
    ''' <summary>
    ''' With the default True, incoming index updates are held back while the control has focus. The
    ''' update is applied when this is False or m_HasFocus is False, so only the pair True/True
    ''' skips it. A skipped value is still recorded so LostFocus can apply it later.
    ''' </summary>
    Private m_SelectedIndexDisableUpdateWithFocus As Boolean = True
    ''' <summary>
    ''' Set by the GotFocus and LostFocus handlers. Besides gating index updates, it makes
    ''' SelectedIndexChanged ignore any change that happens while the control is not focused, so
    ''' such changes are never written to the tag.
    ''' </summary>
    Private m_HasFocus As Boolean = False

    ''' <summary>
    ''' Path whose value drives Text. An empty string means unbound, and ListOfTagPaths leaves it
    ''' out of the registration.
    ''' </summary>
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Shown in Text for bad quality, types that are not supported and formatting failures. It is
    ''' not used while TextShowTimeStamp is on, because that branch never checks quality.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' Numeric format strings: the first serves Double and Single values, the next serves all eight
    ''' integer types. Example: 3.14159 with "0.000" gives "3.142", and 42 with "0" gives "42".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    Private m_TextFormatInteger As String = "0"
    ''' <summary>
    ''' Fixed strings shown for Boolean True and False. The Boolean itself is never passed to a
    ''' format method.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' Composite format for string values, passed to String.Format with the value as argument {0}.
    ''' Example: "{0} psi" with "12" gives "12 psi".
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    ''' <summary>
    ''' When True, Text shows the update's TimeStamp, formatted with the next field, instead of the
    ''' value, whatever the quality.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' Custom DateTime format. Per .NET custom format rules, the slashes become the current
    ''' culture's date separator.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    'These variables do not control items, but keep track of last value
    'when control had focus.
    Private m_LastIndexDataType As UpdateDataTypes = UpdateDataTypes.NotSet
    ''' <summary>
    ''' Last SelectedIndex value received. It is kept even while focus holds index updates back, so
    ''' LostFocus can apply it. m_LastIndexDataType is NotSet until the first good value of a
    ''' supported type, and it also picks the .NET type that SelectedIndexChanged writes back.
    ''' </summary>
    Private m_LastIndexValue As Object
    ''' <summary>
    ''' True once the last SelectedIndex update has passed the quality and type checks in
    ''' SetFinalValues. It stays True even when the conversion or the SelectedIndex assignment that
    ''' follows fails.
    ''' </summary>
    Private m_LastIndexQuality As Boolean

    '5 BackColor Priority Levels
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' Colors are held as Object, a boxed Color, and assigned straight to BackColor through
    ''' late-bound conversion; the public properties expose them as Color. The True color applies
    ''' when the first-level tag is nonzero, True or non-empty.
    ''' </summary>
    Private m_BackColorTrue As Object = Color.Lime
    ''' <summary>
    ''' Shared False color for the whole BackColor cascade. It is shown only when every configured
    ''' level has good quality and is false.
    ''' </summary>
    Private m_BackColorFalse As Object = Color.Red
    ''' <summary>
    ''' Chosen by the cascade when the first configured level it reaches has bad quality. Each of
    ''' the five BackColor tag-path setters also applies it at once when a path changes at runtime.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = Color.Yellow

    ''' <summary>
    ''' Enabled follows this tag, with the polarity set by m_EnabledOnTrue. Bad quality, types that
    ''' are not supported and failures set Enabled to m_EnabledBadQualityEnabled.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' With True, a true value enables the control. With False, the same value disables it and a
    ''' false value enables it.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True

    '5 ForeColor Priority Levels
    Private m_ForeColorTagPath As String = ""
    ''' <summary>
    ''' ForeColor counterparts of the BackColor fields, with their own defaults. The same five-level
    ''' cascade chooses among them.
    ''' </summary>
    Private m_ForeColorTrue As Object = Color.DarkGreen
    Private m_ForeColorFalse As Object = Color.DarkRed
    ''' <summary>
    ''' Chosen by the ForeColor cascade when it reaches a configured level with bad quality, and
    ''' applied directly by the five ForeColor path setters.
    ''' </summary>
    Private m_ForeColorBadQualityColor As Object = Color.Gray

    ''' <summary>
    ''' Location.X binding: Left = CInt(Int(value * Gain) + Offset), and with bad quality Left
    ''' becomes the bad-quality position. Example: value 12.7, gain 2.0 and offset 10 give Int(25.4)
    ''' = 25, plus 10 = 35.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Double gain, applied before flooring, so fractional gains such as 0.5 scale the value before
    ''' it becomes whole pixels.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    ''' <summary>
    ''' Integer offset, added after flooring, so it shifts the result by exact pixels.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0

    ''' <summary>
    ''' Same scheme for Top: gain, floor, offset, with a bad-quality position used when quality is
    ''' bad or the conversion throws.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1
    Private m_Location_Y_Offset As Integer = 0

    ''' <summary>
    ''' Same scheme for Width. The bad-quality width defaults to 100 pixels.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    Private m_Size_Width_BadQualityWidth As Integer = 100
    Private m_Size_Width_Gain As Double = 1
    Private m_Size_Width_Offset As Integer = 0

    ''' <summary>
    ''' Same scheme for Height. The bad-quality height defaults to 16 pixels.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    Private m_Size_Height_BadQualityHeight As Integer = 16
    Private m_Size_Height_Gain As Double = 1
    Private m_Size_Height_Offset As Integer = 0

    ''' <summary>
    ''' Tag binding. It works like Text but stores the result in the control's Tag property, and
    ''' string values are stored as they arrive, with no format string.
    ''' </summary>
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' Stored in Tag for bad quality or formatting failures when the timestamp mode is off.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' Timestamp mode for Tag. As with Text, it ignores quality and writes the formatted TimeStamp.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    ''' <summary>
    ''' Visible follows this tag, with the polarity set by m_VisibleOnTrue. Bad quality and failures
    ''' set Visible to m_VisibleBadQualityVisible.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' With False the mapping flips: a false value shows the control and a true value hides it.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True

    'We need the last 4 Priorities
    Private m_BackColorV02TagPath As String = ""
    ''' <summary>
    ''' Levels two to five each have a path and a True color only, and they share the False and
    ''' bad-quality colors of level one. A lower level's color can appear only when every higher
    ''' configured level has good quality and is false; unconfigured levels are skipped.
    ''' </summary>
    Private m_BackColorV02True As Object = Color.Lime

    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = Color.Lime

    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = Color.Lime

    ''' <summary>
    ''' Level five is the last level the cascade checks. If it is also false, the shared False color
    ''' is used.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = Color.Lime

    ''' <summary>
    ''' Last truth value and quality seen for each BackColor level. They are kept between calls
    ''' because one update carries one tag only, while the cascade needs all five levels. A runtime
    ''' change of a level's path marks its quality False until that tag reports.
    ''' </summary>
    Private m_BackgroundTagV01Value As Boolean
    Private m_BackgroundTagV01Quality As Boolean
    Private m_BackgroundTagV02Value As Boolean
    Private m_BackgroundTagV02Quality As Boolean
    Private m_BackgroundTagV03Value As Boolean
    Private m_BackgroundTagV03Quality As Boolean
    Private m_BackgroundTagV04Value As Boolean
    Private m_BackgroundTagV04Quality As Boolean
    ''' <summary>
    ''' All quality fields start False, but the cascade skips levels whose path is empty, so an
    ''' unused level never shows the bad-quality color.
    ''' </summary>
    Private m_BackgroundTagV05Value As Boolean
    Private m_BackgroundTagV05Quality As Boolean

    'We need the last 4 Priorities
    Private m_ForeColorV02TagPath As String = ""
    ''' <summary>
    ''' Levels two to five of the ForeColor cascade, mirroring the BackColor levels with DarkGreen
    ''' as the default True color.
    ''' </summary>
    Private m_ForeColorV02True As Object = Color.DarkGreen

    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = Color.DarkGreen

    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = Color.DarkGreen

    Private m_ForeColorV05TagPath As String = ""
    ''' <summary>
    ''' ForeColor level five: the last level checked before the shared ForeColor False color.
    ''' </summary>
    Private m_ForeColorV05True As Object = Color.DarkGreen

    ''' <summary>
    ''' Per-level state for the ForeColor cascade, kept between calls for the same reason as the
    ''' BackColor fields above.
    ''' </summary>
    Private m_ForeColorTagV01Value As Boolean
    Private m_ForeColorTagV01Quality As Boolean
    Private m_ForeColorTagV02Value As Boolean
    Private m_ForeColorTagV02Quality As Boolean
    Private m_ForeColorTagV03Value As Boolean
    Private m_ForeColorTagV03Quality As Boolean
    Private m_ForeColorTagV04Value As Boolean
    Private m_ForeColorTagV04Quality As Boolean
    Private m_ForeColorTagV05Value As Boolean
    Private m_ForeColorTagV05Quality As Boolean


#End Region


#Region "Delegate and callback Declarations"

    ''' <summary>
    ''' Signature matches SetFinalValues, so the callback can be passed to Control.Invoke with the
    ''' four values packed into an Object array in this order.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

    ''' <summary>
    ''' Created once per instance and reused by every SetValues call.
    ''' </summary>
    Private delegateCallback As SetValuesCallback = New SetValuesCallback(AddressOf SetFinalValues)

    ''' <summary>
    ''' Passed to AddControlGUID on every registration. Holding it in a field means the same
    ''' delegate instance, bound to UpdateValues, is handed over each time and stays referenced as
    ''' long as the control.
    ''' </summary>
    Private ControlUpdateDelegate As DelegateControlUpdateValues = New DelegateControlUpdateValues(AddressOf UpdateValues)

    ''' <summary>
    ''' Names the exact runtime type of an update in SetFinalValues and remembers the SelectedIndex
    ''' tag's type for write-back. The integer values are only compared in Select Case, never used
    ''' in arithmetic.
    ''' </summary>
    Private Enum UpdateDataTypes As Integer
        ''' <summary>
        ''' NotSet marks that no good SelectedIndex value has arrived yet. SelectedIndexChanged then
        ''' takes its Case Else and writes a Double.
        ''' </summary>
        NotSet = -1
        DoubleFloat = 0
        SingleFloat = 1
        SByteInteger = 2
        ByteInteger = 3
        ShortInteger = 4
        UShortInteger = 5
        IntegerNumber = 6
        UIntegerNumber = 7
        LongInteger = 8
        ULongInteger = 9
        LogicalDiscrete = 10
        TextString = 11
    End Enum

#End Region

    ''' <summary>
    ''' InitializeComponent runs before Init, so the base control is set up before the GUID is
    ''' created and StartRuntime runs. At that point every path is still empty, so nothing is
    ''' registered until a path property is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' Init is the only place that creates the GUID and first turns write-back on.
        Call Init()

    End Sub

#Region "OPC Systems Required Properties Section"

    ''' <summary>
    ''' Always reports True and discards any assigned value. Because the getter equals
    ''' DefaultValue(True), the designer never serializes it.
    ''' </summary>
    <System.ComponentModel.Description("SyncConnection property always enabled."), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> Public Property SyncConnection() As Boolean
        Get
            ' Fixed result: no field backs this property.
            SyncConnection = True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Only stored. No registration is needed, because SelectedIndexChanged reads the switch at the
    ''' moment of each user change.
    ''' </summary>
    <System.ComponentModel.Description("Enable Setting Value of SetValueOPCSystems_Tag with Value on ComboBox SelectedIndex Change"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(False)> Public Property SetValueOPCSystems() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)

            ' Unlike the binding properties, this setter does not call StartRuntime.
            m_SetValue = Value

        End Set
    End Property

    ''' <summary>
    ''' The operator-event settings are plain values read at write time, so their setters do not
    ''' re-register anything.
    ''' </summary>
    <System.ComponentModel.Description("Enable Operator Event"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(False)> _
Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueOperatorEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' The text is passed unchanged as the description element of the operator-event arrays.
    ''' </summary>
    <System.ComponentModel.Description("Description for Operator Event"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("")> _
Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' The priority is passed through unchanged; this class enforces no range on it.
    ''' </summary>
    <System.ComponentModel.Description("Priority for Operator Event"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> _
Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' The group name is passed through unchanged, with "Operator Events" as the default.
    ''' </summary>
    <System.ComponentModel.Description("Group Name for Operator Event"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("Operator Events")> _
Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property

#End Region

#Region "OPCControlsCombobox Property Declarations"


    '------------------- BEGIN SelectedIndex PROPERTIES ------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for SelectedIndex Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property SelectedIndexOPCSystems_Tag() As String
        Get

            Return m_SelectedIndexTagPath

        End Get
        Set(ByVal Value As String)

            ' Only a real change of path resets the shown index. Setting the same path again keeps
            ' the current selection but still re-registers below.
            If Value <> m_SelectedIndexTagPath Then

                ' Cleared before the reset so that assigning the bad-quality index does not reach
                ' WriteTags through SelectedIndexChanged. It stays False until SetFinalValues
                ' handles an update for this tag and sets it True again, so user changes are not
                ' written in between.
                m_EnableSetValue = False

                ' Skipped at design time, where IsDesignerHosted returns True. Only a running
                ' control shows the bad-quality index while it waits for the new tag's first
                ' update.
                If IsDesignerHosted() = False Then
                    SelectedIndex = m_SelectedIndexBadQualityIndex
                End If

            End If

            ' The path is stored before StartRuntime so that ListOfTagPaths sees the new value.
            ' StartRuntime then registers the complete current list, not just this path.
            m_SelectedIndexTagPath = Value
            ' Runs for every assignment, including one that keeps the same path.
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' A new value affects only later bad-quality cases; the index shown now is not changed here.
    ''' </summary>
    <System.ComponentModel.Description("SelectedIndex when OPC Systems Tag and Parameter for SelectedIndexOPCSystems_Tag has bad quality"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property SelectedIndexOPCSystemsBadQualityIndex() As Integer
        Get

            Return m_SelectedIndexBadQualityIndex

        End Get
        Set(ByVal Value As Integer)

            ' StartRuntime runs again even though no path changed, so the whole list is sent once
            ' more.
            m_SelectedIndexBadQualityIndex = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Decides whether an index update may change the selection while the user has the control
    ''' focused; see m_SelectedIndexDisableUpdateWithFocus for the rule.
    ''' </summary>
    <System.ComponentModel.Description("Disable SelectedIndex Update when Control has Focus"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> Public Property SelectedIndexOPCSystemsDisableUpdateWithFocus() As Boolean
        Get

            Return m_SelectedIndexDisableUpdateWithFocus

        End Get
        Set(ByVal Value As Boolean)

            ' Changing this while the control is focused does not apply the held value at once;
            ' that happens on the next update or on LostFocus.
            m_SelectedIndexDisableUpdateWithFocus = Value
            StartRuntime()

        End Set
    End Property

    '------------------- BEGIN Text PROPERTIES ------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Text Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property TextOPCSystems_Tag() As String
        Get

            Return m_TextTagPath

        End Get
        Set(ByVal Value As String)

            ' As with the other path setters, a runtime change shows the bad-quality text at once
            ' and then waits for the new tag's first update.
            If Value <> m_TextTagPath Then
                If IsDesignerHosted() = False Then
                    ' Uses the current bad-quality text, so set TextOPCSystemsBadQualityText
                    ' before the path if both are assigned in code.
                    Text = m_TextBadQualityText
                End If
            End If

            ' Stored even when unchanged, then re-registered through StartRuntime.
            m_TextTagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' A new text takes effect on the next bad-quality update or failure; the text shown now is not
    ''' refreshed here.
    ''' </summary>
    <System.ComponentModel.Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("?????")> Public Property TextOPCSystemsBadQualityText() As String
        Get

            Return m_TextBadQualityText

        End Get
        Set(ByVal Value As String)

            m_TextBadQualityText = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Passed to Double.ToString and Single.ToString. If the runtime rejects the format with an
    ''' exception, SetFinalValues shows the bad-quality text instead.
    ''' </summary>
    <System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a Float number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0.000")> Public Property TextOPCSystemsFormatFloat() As String
        Get

            Return m_TextFormatFloat

        End Get
        Set(ByVal Value As String)

            m_TextFormatFloat = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Shared by all eight integer types, so "000" turns 7 into "007" for a Byte tag as well as for
    ''' an Int64 tag.
    ''' </summary>
    <System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is an Integer number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0")> Public Property TextOPCSystemsFormatInteger() As String
        Get

            Return m_TextFormatInteger

        End Get
        Set(ByVal Value As String)

            m_TextFormatInteger = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Shown as it is for a true Boolean; it is not a format string.
    ''' </summary>
    <System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("True")> Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get

            Return m_TextFormatBooleanTrue

        End Get
        Set(ByVal Value As String)

            m_TextFormatBooleanTrue = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Shown as it is for a false Boolean.
    ''' </summary>
    <System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and False"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("False")> Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get

            Return m_TextFormatBooleanFalse

        End Get
        Set(ByVal Value As String)

            m_TextFormatBooleanFalse = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Braces that must appear literally have to be doubled, as String.Format requires. A
    ''' placeholder such as {1} has no argument and throws, which SetFinalValues turns into the
    ''' bad-quality text.
    ''' </summary>
    <System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text."), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("{0}")> Public Property TextOPCSystemsFormatString() As String
        Get

            Return m_TextFormatString

        End Get
        Set(ByVal Value As String)

            m_TextFormatString = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' In this mode even a bad-quality update shows its timestamp, because the timestamp branch is
    ''' taken before quality is checked.
    ''' </summary>
    <System.ComponentModel.Description("Show Date and Time of value instead of value in Text property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(False)> Public Property TextShowTimeStamp() As Boolean
        Get

            Return m_TextShowTimeStamp

        End Get
        Set(ByVal Value As Boolean)

            m_TextShowTimeStamp = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' If TimeStamp.ToString throws for this format, the error is swallowed and Text keeps what it
    ''' showed before.
    ''' </summary>
    <System.ComponentModel.Description("Format of Date and Time of value when TextShowTimeStamp is set to True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> Public Property TextShowTimeStampFormat() As String
        Get

            Return m_TextShowTimeStampFormat

        End Get
        Set(ByVal Value As String)

            m_TextShowTimeStampFormat = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ BackColor Property ---------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property BackColorOPCSystems_Tag() As String
        Get

            Return m_BackColorTagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change paints the bad-quality color and marks level one bad. For a
            ' non-empty path, the cascade then keeps choosing the bad-quality color until the new
            ' tag delivers a good value.
            If Value <> m_BackColorTagPath Then
                If IsDesignerHosted() = False Then
                    ' Applied directly, without running the cascade, so it overrides whatever a
                    ' lower level was showing.
                    BackColor = m_BackColorBadQualityColor
                    ' Without this reset the cascade would go on using the old tag's last good
                    ' value for the new path.
                    m_BackgroundTagV01Quality = False
                End If
            End If

            ' StartRuntime then registers the new path together with all the others.
            m_BackColorTagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Follows the designer's ShouldSerialize naming convention: the color is written to designer
    ''' code only when it differs from Color.Lime. This takes the place of a DefaultValue attribute,
    ''' which the property does not have.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        ' Compares the boxed field with Color.Lime through Object.Equals.
        ShouldSerializeBackColorOPCSystemsTrue = (Not m_BackColorTrue.Equals(Color.Lime))
    End Function
    ''' <summary>
    ''' Reads the Object field back as Color. The color is used from the next cascade evaluation on.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag value is True"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorOPCSystemsTrue() As Color
        Get

            Return m_BackColorTrue

        End Get
        Set(ByVal Value As Color)

            ' The Color is boxed into the Object field, so ShouldSerialize and the cascade see the
            ' new value.
            m_BackColorTrue = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Red, the field's initial value.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        ShouldSerializeBackColorOPCSystemsFalse = (Not m_BackColorFalse.Equals(Color.Red))
    End Function
    ''' <summary>
    ''' Used by the cascade when every configured BackColor level has good quality and is false.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag value is False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorOPCSystemsFalse() As Color
        Get

            Return m_BackColorFalse

        End Get
        Set(ByVal Value As Color)

            m_BackColorFalse = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Yellow.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        ShouldSerializeBackColorOPCSystemsBadQualityColor = (Not m_BackColorBadQualityColor.Equals(Color.Yellow))
    End Function
    ''' <summary>
    ''' Shown from the next cascade evaluation or the next BackColor path change on.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorOPCSystemsBadQualityColor() As Color
        Get

            Return m_BackColorBadQualityColor

        End Get
        Set(ByVal Value As Color)

            m_BackColorBadQualityColor = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ Enabled Property ---------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Enabled Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property EnabledOPCSystems_Tag() As String
        Get

            Return m_EnabledTagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change sets Enabled to the bad-quality setting until the new tag reports.
            If Value <> m_EnabledTagPath Then
                If IsDesignerHosted() = False Then
                    ' At runtime this can disable the control before any value arrives, if the
                    ' bad-quality setting is False.
                    Enabled = m_EnabledBadQualityEnabled
                End If
            End If

            m_EnabledTagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Also applied when the value's type is not supported or the Select Case throws.
    ''' </summary>
    <System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get

            Return m_EnabledBadQualityEnabled

        End Get
        Set(ByVal Value As Boolean)

            m_EnabledBadQualityEnabled = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Polarity: with True, a nonzero, True or non-empty value enables the control; with False the
    ''' result is inverted, so value 0 enables it and value 5 disables it.
    ''' </summary>
    <System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable ComboBox when EnabledOPCSystems_Tag is False."), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get

            Return m_EnabledOnTrue

        End Get
        Set(ByVal Value As Boolean)

            m_EnabledOnTrue = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ ForeColor Property ---------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property ForeColorOPCSystems_Tag() As String
        Get

            Return m_ForeColorTagPath

        End Get
        Set(ByVal Value As String)

            ' Same behavior as the BackColor path setter, applied to ForeColor and the level-one
            ' ForeColor quality.
            If Value <> m_ForeColorTagPath Then
                If IsDesignerHosted() = False Then
                    ForeColor = m_ForeColorBadQualityColor
                    ' Level one counts as bad until the new tag's first good update, so the
                    ' ForeColor cascade shows the bad-quality color meanwhile.
                    m_ForeColorTagV01Quality = False
                End If
            End If

            m_ForeColorTagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        ShouldSerializeForeColorOPCSystemsTrue = (Not m_ForeColorTrue.Equals(Color.DarkGreen))
    End Function
    ''' <summary>
    ''' Shown when level one of ForeColor is configured, good and true.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag value is True"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorOPCSystemsTrue() As Color
        Get

            Return m_ForeColorTrue

        End Get
        Set(ByVal Value As Color)

            m_ForeColorTrue = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.DarkRed.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        ShouldSerializeForeColorOPCSystemsFalse = (Not m_ForeColorFalse.Equals(Color.DarkRed))
    End Function
    ''' <summary>
    ''' Shown when every configured ForeColor level has good quality and is false.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag value is False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorOPCSystemsFalse() As Color
        Get

            Return m_ForeColorFalse

        End Get
        Set(ByVal Value As Color)

            m_ForeColorFalse = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Gray.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        ShouldSerializeForeColorOPCSystemsBadQualityColor = (Not m_ForeColorBadQualityColor.Equals(Color.Gray))
    End Function
    ''' <summary>
    ''' Shown when the cascade reaches a configured ForeColor level with bad quality.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorOPCSystemsBadQualityColor() As Color
        Get

            Return m_ForeColorBadQualityColor

        End Get
        Set(ByVal Value As Color)

            m_ForeColorBadQualityColor = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ BackColor Priority 2 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property BackColorV02OPCSystems_Tag() As String
        Get

            Return m_BackColorV02TagPath

        End Get
        Set(ByVal Value As String)

            ' A change of the level-two path paints the bad-quality color at once, even if level
            ' one is currently true, and marks level two bad. The next update of any BackColor tag
            ' runs the cascade again, where a good and true level one still wins.
            If Value <> m_BackColorV02TagPath Then
                If IsDesignerHosted() = False Then
                    ' Direct assignment, not a cascade run, so the color of a true higher level is
                    ' overwritten until the next BackColor update.
                    BackColor = m_BackColorBadQualityColor
                    ' While level one is unconfigured or good and false, the cascade now stops at
                    ' level two with the bad-quality color.
                    m_BackgroundTagV02Quality = False
                End If
            End If

            m_BackColorV02TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Lime, like the other BackColor True colors.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        ShouldSerializeBackColorV02OPCSystemsTrue = (Not m_BackColorV02True.Equals(Color.Lime))
    End Function
    ''' <summary>
    ''' Shown only when level one is unconfigured or good and false, and level two is good and
    ''' nonzero, True or non-empty.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorV02OPCSystemsTrue() As Color
        Get

            Return m_BackColorV02True

        End Get
        Set(ByVal Value As Color)

            m_BackColorV02True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ BackColor Priority 3 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property BackColorV03OPCSystems_Tag() As String
        Get

            Return m_BackColorV03TagPath

        End Get
        Set(ByVal Value As String)

            ' Level three path: same runtime reset as level two, marking level three bad.
            If Value <> m_BackColorV03TagPath Then
                If IsDesignerHosted() = False Then
                    BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV03Quality = False
                End If
            End If

            m_BackColorV03TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        ShouldSerializeBackColorV03OPCSystemsTrue = (Not m_BackColorV03True.Equals(Color.Lime))
    End Function
    ''' <summary>
    ''' Reached only after levels one and two are each unconfigured or good and false.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorV03OPCSystemsTrue() As Color
        Get

            Return m_BackColorV03True

        End Get
        Set(ByVal Value As Color)

            m_BackColorV03True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ BackColor Priority 4 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property BackColorV04OPCSystems_Tag() As String
        Get

            Return m_BackColorV04TagPath

        End Get
        Set(ByVal Value As String)

            ' Level four path: same runtime reset, marking level four bad.
            If Value <> m_BackColorV04TagPath Then
                If IsDesignerHosted() = False Then
                    BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV04Quality = False
                End If
            End If

            m_BackColorV04TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        ShouldSerializeBackColorV04OPCSystemsTrue = (Not m_BackColorV04True.Equals(Color.Lime))
    End Function
    ''' <summary>
    ''' Reached only after levels one to three are each unconfigured or good and false.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorV04OPCSystemsTrue() As Color
        Get

            Return m_BackColorV04True

        End Get
        Set(ByVal Value As Color)

            m_BackColorV04True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ BackColor Priority 5 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property BackColorV05OPCSystems_Tag() As String
        Get

            Return m_BackColorV05TagPath

        End Get
        Set(ByVal Value As String)

            ' Level five path: same runtime reset, marking level five bad.
            If Value <> m_BackColorV05TagPath Then
                If IsDesignerHosted() = False Then
                    BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV05Quality = False
                End If
            End If

            m_BackColorV05TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        ShouldSerializeBackColorV05OPCSystemsTrue = (Not m_BackColorV05True.Equals(Color.Lime))
    End Function
    ''' <summary>
    ''' Reached only after levels one to four are each unconfigured or good and false. If level five
    ''' is false as well, the shared False color is used.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property BackColorV05OPCSystemsTrue() As Color
        Get

            Return m_BackColorV05True

        End Get
        Set(ByVal Value As Color)

            m_BackColorV05True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ ForeColor Priority 2 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property ForeColorV02OPCSystems_Tag() As String
        Get

            Return m_ForeColorV02TagPath

        End Get
        Set(ByVal Value As String)

            ' ForeColor level two: same runtime behavior as BackColorV02OPCSystems_Tag, using the
            ' ForeColor bad-quality color.
            If Value <> m_ForeColorV02TagPath Then
                If IsDesignerHosted() = False Then
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV02Quality = False
                End If
            End If

            m_ForeColorV02TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        ShouldSerializeForeColorV02OPCSystemsTrue = (Not m_ForeColorV02True.Equals(Color.DarkGreen))
    End Function
    ''' <summary>
    ''' Shown only when ForeColor level one is unconfigured or good and false, and level two is good
    ''' and true.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorV02OPCSystemsTrue() As Color
        Get

            Return m_ForeColorV02True

        End Get
        Set(ByVal Value As Color)

            m_ForeColorV02True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ ForeColor Priority 3 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property ForeColorV03OPCSystems_Tag() As String
        Get

            Return m_ForeColorV03TagPath

        End Get
        Set(ByVal Value As String)

            ' ForeColor level three path: same reset, marking level three bad.
            If Value <> m_ForeColorV03TagPath Then
                If IsDesignerHosted() = False Then
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV03Quality = False
                End If
            End If

            m_ForeColorV03TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        ShouldSerializeForeColorV03OPCSystemsTrue = (Not m_ForeColorV03True.Equals(Color.DarkGreen))
    End Function
    ''' <summary>
    ''' Reached only after ForeColor levels one and two are each unconfigured or good and false.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorV03OPCSystemsTrue() As Color
        Get

            Return m_ForeColorV03True

        End Get
        Set(ByVal Value As Color)

            m_ForeColorV03True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ ForeColor Priority 4 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property ForeColorV04OPCSystems_Tag() As String
        Get

            Return m_ForeColorV04TagPath

        End Get
        Set(ByVal Value As String)

            ' ForeColor level four path: same reset, marking level four bad.
            If Value <> m_ForeColorV04TagPath Then
                If IsDesignerHosted() = False Then
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV04Quality = False
                End If
            End If

            m_ForeColorV04TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        ShouldSerializeForeColorV04OPCSystemsTrue = (Not m_ForeColorV04True.Equals(Color.DarkGreen))
    End Function
    ''' <summary>
    ''' Reached only after ForeColor levels one to three are each unconfigured or good and false.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorV04OPCSystemsTrue() As Color
        Get

            Return m_ForeColorV04True

        End Get
        Set(ByVal Value As Color)

            m_ForeColorV04True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ ForeColor Priority 5 Property ----------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property ForeColorV05OPCSystems_Tag() As String
        Get

            Return m_ForeColorV05TagPath

        End Get
        Set(ByVal Value As String)

            ' ForeColor level five path: same reset, marking level five bad.
            If Value <> m_ForeColorV05TagPath Then
                If IsDesignerHosted() = False Then
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV05Quality = False
                End If
            End If

            m_ForeColorV05TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Serialized only when different from Color.DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        ShouldSerializeForeColorV05OPCSystemsTrue = (Not m_ForeColorV05True.Equals(Color.DarkGreen))
    End Function
    ''' <summary>
    ''' The last ForeColor level checked. If it is false too, ForeColorOPCSystemsFalse applies.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> Public Property ForeColorV05OPCSystemsTrue() As Color
        Get

            Return m_ForeColorV05True

        End Get
        Set(ByVal Value As Color)

            m_ForeColorV05True = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ Location Properties --------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.X Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property Location_X_OPCSystems_Tag() As String
        Get

            Return m_Location_X_TagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change moves the control to the bad-quality X position until the new tag
            ' reports.
            If Value <> m_Location_X_TagPath Then
                If IsDesignerHosted() = False Then
                    ' Setting Left moves the control within its parent's client area.
                    Left = m_Location_X_BadQualityPosition
                End If
            End If

            m_Location_X_TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Pixel value used directly for Left, with no gain or offset.
    ''' </summary>
    <System.ComponentModel.Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get

            Return m_Location_X_BadQualityPosition

        End Get
        Set(ByVal Value As Integer)

            m_Location_X_BadQualityPosition = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Multiplied before Int floors the product, so results round toward negative infinity: value
    ''' -0.5 with gain 1 gives Int(-0.5) = -1, not 0.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(1.0)> Public Property Location_X_OPCSystemsGain() As Double
        Get

            Return m_Location_X_Gain

        End Get
        Set(ByVal Value As Double)

            m_Location_X_Gain = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Added after flooring, so it shifts by exact pixels: value 2.5, gain 10 and offset -5 give
    ''' Int(25.0) - 5 = 20.
    ''' </summary>
    <System.ComponentModel.Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property Location_X_OPCSystemsOffset() As Integer
        Get

            Return m_Location_X_Offset

        End Get
        Set(ByVal Value As Integer)

            m_Location_X_Offset = Value
            StartRuntime()

        End Set
    End Property

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.Y Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property Location_Y_OPCSystems_Tag() As String
        Get

            Return m_Location_Y_TagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change moves the control to the bad-quality Y position until the new tag
            ' reports.
            If Value <> m_Location_Y_TagPath Then
                If IsDesignerHosted() = False Then
                    Top = m_Location_Y_BadQualityPosition
                End If
            End If

            m_Location_Y_TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Pixel value used directly for Top, with no gain or offset.
    ''' </summary>
    <System.ComponentModel.Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get

            Return m_Location_Y_BadQualityPosition

        End Get
        Set(ByVal Value As Integer)

            m_Location_Y_BadQualityPosition = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Applied before flooring, as for X: value 101 with gain 0.5 gives Int(50.5) = 50.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(1.0)> Public Property Location_Y_OPCSystemsGain() As Double
        Get

            Return m_Location_Y_Gain

        End Get
        Set(ByVal Value As Double)

            m_Location_Y_Gain = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Added after flooring: value 100, gain 0.5 and offset 20 give 50 + 20 = 70.
    ''' </summary>
    <System.ComponentModel.Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property Location_Y_OPCSystemsOffset() As Integer
        Get

            Return m_Location_Y_Offset

        End Get
        Set(ByVal Value As Integer)

            m_Location_Y_Offset = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ Size Properties ------------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Width Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property Size_Width_OPCSystems_Tag() As String
        Get

            Return m_Size_Width_TagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change sets the bad-quality width until the new tag reports.
            If Value <> m_Size_Width_TagPath Then
                If IsDesignerHosted() = False Then
                    Width = m_Size_Width_BadQualityWidth
                End If
            End If

            m_Size_Width_TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Width used directly, with no gain or offset.
    ''' </summary>
    <System.ComponentModel.Description("Width when Size_Width_OPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(100)> Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get

            Return m_Size_Width_BadQualityWidth

        End Get
        Set(ByVal Value As Integer)

            m_Size_Width_BadQualityWidth = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Example: value 7, gain 15 and offset 40 give Int(105.0) + 40 = 145 pixels.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(1.0)> Public Property Size_Width_OPCSystemsGain() As Double
        Get

            Return m_Size_Width_Gain

        End Get
        Set(ByVal Value As Double)

            m_Size_Width_Gain = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Added after flooring, so an offset can keep a minimum width when the tag reads 0.
    ''' </summary>
    <System.ComponentModel.Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property Size_Width_OPCSystemsOffset() As Integer
        Get

            Return m_Size_Width_Offset

        End Get
        Set(ByVal Value As Integer)

            m_Size_Width_Offset = Value
            StartRuntime()

        End Set
    End Property

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Height Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property Size_Height_OPCSystems_Tag() As String
        Get

            Return m_Size_Height_TagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change sets the bad-quality height until the new tag reports.
            If Value <> m_Size_Height_TagPath Then
                If IsDesignerHosted() = False Then
                    Height = m_Size_Height_BadQualityHeight
                End If
            End If

            m_Size_Height_TagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Height used directly, with no gain or offset.
    ''' </summary>
    <System.ComponentModel.Description("Height when Size_Height_OPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(16)> Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get

            Return m_Size_Height_BadQualityHeight

        End Get
        Set(ByVal Value As Integer)

            m_Size_Height_BadQualityHeight = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Example: value 90 with gain 0.25 gives Int(22.5) = 22, so the fraction is dropped, not
    ''' rounded.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(1.0)> Public Property Size_Height_OPCSystemsGain() As Double
        Get

            Return m_Size_Height_Gain

        End Get
        Set(ByVal Value As Double)

            m_Size_Height_Gain = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Added after flooring, like the other offsets.
    ''' </summary>
    <System.ComponentModel.Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> Public Property Size_Height_OPCSystemsOffset() As Integer
        Get

            Return m_Size_Height_Offset

        End Get
        Set(ByVal Value As Integer)

            m_Size_Height_Offset = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ Tag Property ---------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Tag Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property TagOPCSystems_Tag() As String
        Get

            Return m_TagTagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change puts the bad-quality text into Tag until the new tag reports.
            If Value <> m_TagTagPath Then
                If IsDesignerHosted() = False Then
                    ' Tag is typed Object, but this binding always stores strings in it.
                    Tag = m_TagBadQualityText
                End If
            End If

            m_TagTagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Stored in Tag for bad quality and formatting failures.
    ''' </summary>
    <System.ComponentModel.Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("?????")> Public Property TagOPCSystemsBadQualityText() As String
        Get

            Return m_TagBadQualityText

        End Get
        Set(ByVal Value As String)

            m_TagBadQualityText = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Float format for Double and Single values written to Tag.
    ''' </summary>
    <System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is a Float number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0.000")> Public Property TagOPCSystemsFormatFloat() As String
        Get

            Return m_TagFormatFloat

        End Get
        Set(ByVal Value As String)

            m_TagFormatFloat = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Integer format shared by all eight integer types for Tag.
    ''' </summary>
    <System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0")> Public Property TagOPCSystemsFormatInteger() As String
        Get

            Return m_TagFormatInteger

        End Get
        Set(ByVal Value As String)

            m_TagFormatInteger = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Stored as it is in Tag for a true Boolean.
    ''' </summary>
    <System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("True")> Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get

            Return m_TagFormatBooleanTrue

        End Get
        Set(ByVal Value As String)

            m_TagFormatBooleanTrue = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Stored as it is in Tag for a false Boolean.
    ''' </summary>
    <System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("False")> Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get

            Return m_TagFormatBooleanFalse

        End Get
        Set(ByVal Value As String)

            m_TagFormatBooleanFalse = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' When True, Tag receives the formatted timestamp whatever the quality.
    ''' </summary>
    <System.ComponentModel.Description("Show Date and Time of value instead of value in Tag property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(False)> Public Property TagShowTimeStamp() As Boolean
        Get

            Return m_TagShowTimeStamp

        End Get
        Set(ByVal Value As Boolean)

            m_TagShowTimeStamp = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' A format that throws leaves Tag unchanged, because the error is swallowed.
    ''' </summary>
    <System.ComponentModel.Description("Format of Date and Time of value when TagShowTimeStamp is set to True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> Public Property TagShowTimeStampFormat() As String
        Get

            Return m_TagShowTimeStampFormat

        End Get
        Set(ByVal Value As String)

            m_TagShowTimeStampFormat = Value
            StartRuntime()

        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '------------------------------ Visible Property ---------------------------------
    '-----------------------------------------------------------------------------------

    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Visible Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> Public Property VisibleOPCSystems_Tag() As String
        Get

            Return m_VisibleTagPath

        End Get
        Set(ByVal Value As String)

            ' A runtime change sets Visible to the bad-quality setting until the new tag reports.
            If Value <> m_VisibleTagPath Then
                If IsDesignerHosted() = False Then
                    Visible = m_VisibleBadQualityVisible
                End If
            End If

            m_VisibleTagPath = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Also applied when the value's type is not supported or the conversion throws.
    ''' </summary>
    <System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get

            Return m_VisibleBadQualityVisible

        End Get
        Set(ByVal Value As Boolean)

            m_VisibleBadQualityVisible = Value
            StartRuntime()

        End Set
    End Property

    ''' <summary>
    ''' Example with False: value 0 shows the control and value 1 hides it.
    ''' </summary>
    <System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show ComboBox when VisibleOPCSystems_Tag is False."), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get

            Return m_VisibleOnTrue

        End Get
        Set(ByVal Value As Boolean)

            m_VisibleOnTrue = Value
            StartRuntime()

        End Set
    End Property

#End Region

#Region "OPC Systems Interface Code"

    ''' <summary>
    ''' Called once from the constructor. A GUID is created only if none exists yet, then write-back
    ''' is turned on and StartRuntime is tried.
    ''' </summary>
    Private Sub Init()

        ' In VB a string that is Nothing compares equal to "", so the field, never assigned before
        ' this point, counts as empty here and in StartRuntime.
        If m_InstanceGUID = "" Then
            Call CreateNewGUID()
        End If

        ' Set before StartRuntime so write-back is on from the start; a later change of the
        ' SelectedIndex tag path turns it off again until that tag reports.
        m_EnableSetValue = True
        StartRuntime()

    End Sub

    ''' <summary>
    ''' Called from the constructor and from the binding property setters. Each call sends the full
    ''' current path list again; with no paths nothing is sent and m_InRuntime keeps its value.
    ''' </summary>
    Private Sub StartRuntime()

        ' No registration happens at design time, so a control in the designer never receives
        ' updates.
        If IsDesignerHosted() = True Then
            Exit Sub
        End If

        ' Guards calls made before Init has created the GUID, the key that ties these paths and
        ' the delegate to this instance.
        If m_InstanceGUID = "" Then
            Exit Sub
        End If

        ' Example: with SelectedIndex and Text both on path A and BackColor on B the list is A, A,
        ' B; duplicates are not removed.
        Dim ListOfTagsToCheck() As String = ListOfTagPaths()

        ' An empty list means no path is bound, and nothing is registered.
        If ListOfTagsToCheck.GetLength(0) > 0 Then
            Call ModuleOPCSystems.AddControlGUID(ListOfTagsToCheck, m_InstanceGUID, ControlUpdateDelegate)
            ' Only from this point does UpdateValues pass updates on.
            m_InRuntime = True
        End If

    End Sub

    ''' <summary>
    ''' Thin wrapper used by the property setters and StartRuntime.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

#Region "Designer Hosted Detection"
    ''' <summary>
    ''' Cache for the design-mode check, so LicenseManager is asked only once per instance on
    ''' success.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    Private m_InDesignMode As Boolean = False

    ''' <summary>
    ''' The first successful check is cached in the two fields above, and later calls return the
    ''' cached answer.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean

        ' Only the first call, or a call after a failed check, gets past this test.
        If m_DesignModeHasBeenChecked = False Then

            Try

                ' LicenseManager.UsageMode reports Designtime while a designer creates the
                ' component.
                If System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime Then
                    'Probably In design mode.

                    m_InDesignMode = True

                Else

                    m_InDesignMode = False

                End If

            Catch Exception As System.Exception

                ' If the check throws, the control is treated as in design mode and nothing is
                ' cached, so the next call tries again.
                Return True

            End Try

            ' Cached only after a check that did not throw.
            m_DesignModeHasBeenChecked = True

            Return m_InDesignMode

        Else

            Return m_InDesignMode

        End If

    End Function
#End Region

    ''' <summary>
    ''' Builds a random identifier for this instance and stores its string form, a 36-character
    ''' hyphenated hexadecimal string, in m_InstanceGUID.
    ''' </summary>
    Private Sub CreateNewGUID()

        '
        'Guids must be unique among Controls, but members of the same
        'control need to use the same GUID, so it has to be passed as a parameter
        '

        Dim MyGUID As System.Guid
        ' The Guid constructor that takes a Byte array needs exactly 16 bytes; b(15) declares
        ' indexes 0 to 15.
        Dim b(15) As Byte
        Dim r As New System.Security.Cryptography.RNGCryptoServiceProvider()
        ' Fills all 16 bytes from the cryptographic random generator, which is disposed right
        ' after use.
        r.GetBytes(b)
        r.Dispose()
        ' The bytes are used as they are, so the Guid's version and variant fields are random as
        ' well.
        MyGUID = New System.Guid(b)
        ' StartRuntime passes this string to AddControlGUID on every registration.
        m_InstanceGUID = MyGUID.ToString()

    End Sub

    ''' <summary>
    ''' Entry point for the delegate given to AddControlGUID. It checks m_InRuntime and forwards the
    ''' four values; the move to the control's thread happens in SetValues.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

        ' Drops updates until StartRuntime has registered at least one path.
        If m_InRuntime = False Then
            Exit Sub
        End If

        ' All four values are passed on unchanged.
        SetValues(FullTagPath, Value, Quality, TimeStamp)

    End Sub

    ''' <summary>
    ''' Control.Invoke runs SetFinalValues on the thread that owns the control's handle and waits
    ''' until it returns.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

        Try
            ' Invoke throws when the handle does not exist or the control is disposed. In that
            ' case the update is not applied, and only its path is passed to AddRefreshTag.
            Me.Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception

            'CONTROL IS MOST LIKELY GETTING DISPOSED OF IF WE GET HERE.

            'SECOND CHANCE IN CASE THE 1ST INVOKE FAILS BECAUSE OF A THREADING ISSUE.
            AddRefreshTag(FullTagPath)

        End Try

    End Sub

    ''' <summary>
    ''' Applies one update to every property bound to FullTagPath. The value is first sorted by
    ''' exact type into one typed local. Each binding then compares its own path on its own, so a
    ''' tag bound to several properties updates all of them in one call. The color cascades run
    ''' again whenever any of their five paths matches. Bad quality, Nothing and types that are not
    ''' supported all lead to each property's bad-quality handling.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

        'THIS CODE HAS BEEN DONE IN THE CALLING THREAD OF THE SETVALUESCALLBACK.

        Dim DataType As UpdateDataTypes

        'FIND REGISTRY VALUE ACTUAL
        Dim bActualValue As Boolean
        ' Used by both cascades as the flag for a configured level with bad quality, and reset
        ' before each cascade.
        Dim bOutOfServiceValue As Boolean
        ' Only the local that matches DataType is assigned. The others keep their defaults and are
        ' not read for this update.
        Dim bByte As Byte
        Dim dcDouble As Double
        Dim iShort As Int16
        Dim i As Integer
        Dim lLong As Int64
        Dim sbSByte As SByte
        Dim sSingle As Single
        Dim sString As String
        Dim uiShort As UInt16
        Dim uiInt As UInt32
        Dim ulLong As UInt64

        'EVALUATE QUALITY OF REGISTER
        If Quality = True Then

            ' Nothing counts as bad quality. The checks use exact type identity, so a Decimal, a
            ' DateTime or any type not listed goes to the Else branch and is treated as bad
            ' quality too.
            If Value Is Nothing Then
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                'Actual - Double
                DataType = UpdateDataTypes.DoubleFloat
                dcDouble = CDbl(Value)
            ElseIf Value.GetType Is GetType(Integer) Then
                'Actual - Integer
                DataType = UpdateDataTypes.IntegerNumber
                i = CInt(Value)
            ElseIf Value.GetType Is GetType(Boolean) Then
                'Actual - Boolean
                DataType = UpdateDataTypes.LogicalDiscrete
                bActualValue = CBool(Value)
            ElseIf Value.GetType Is GetType(String) Then
                ' Strings count as good quality even when empty. Each binding then gives the empty
                ' string its own meaning, such as index 0 or false.
                DataType = UpdateDataTypes.TextString
                sString = CStr(Value)
            ElseIf Value.GetType Is GetType(Int64) Then
                'Actual - Long
                DataType = UpdateDataTypes.LongInteger
                lLong = CLng(Value)
            ElseIf Value.GetType Is GetType(UInt64) Then
                'Actual - Unsigned Long
                DataType = UpdateDataTypes.ULongInteger
                ulLong = CULng(Value)
            ElseIf Value.GetType Is GetType(UInt32) Then
                'Actual - Unsigned Int
                DataType = UpdateDataTypes.UIntegerNumber
                uiInt = CUInt(Value)
            ElseIf Value.GetType Is GetType(Int16) Then
                'Actual - Int16
                DataType = UpdateDataTypes.ShortInteger
                iShort = CShort(Value)
            ElseIf Value.GetType Is GetType(UInt16) Then
                DataType = UpdateDataTypes.UShortInteger
                uiShort = CUShort(Value)
            ElseIf Value.GetType Is GetType(SByte) Then
                DataType = UpdateDataTypes.SByteInteger
                sbSByte = CSByte(Value)
            ElseIf Value.GetType Is GetType(Byte) Then
                DataType = UpdateDataTypes.ByteInteger
                bByte = CByte(Value)
            ElseIf Value.GetType Is GetType(Single) Then
                DataType = UpdateDataTypes.SingleFloat
                sSingle = CSng(Value)
            Else
                ' In the bad-quality cases DataType keeps its default 0, DoubleFloat, but every
                ' use of it below sits inside a Quality = True branch.
                Quality = False
            End If

        End If

        'UPDATE SELECTEDINDEX
        If m_SelectedIndexTagPath = FullTagPath Then

            ' Cleared so the SelectedIndex assignments below do not trigger a write in
            ' SelectedIndexChanged. It is set True again at the end of this block.
            m_EnableSetValue = False

            If Quality = True Then

                Try

                    ' Recorded before conversion, and even when focus holds the update back, so
                    ' LostFocus can later apply the latest value.
                    m_LastIndexValue = Value
                    m_LastIndexQuality = True

                    ' Each case records its type so SelectedIndexChanged can write the user's
                    ' choice back in the same type.
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            m_LastIndexDataType = UpdateDataTypes.DoubleFloat

                            ' CInt rounds half to even and throws OverflowException outside the
                            ' Integer range: 2.5 gives index 2, 3.5 gives 4 and 2.6 gives 3. An
                            ' index outside -1 to Items.Count - 1 makes SelectedIndex throw, and
                            ' the Catch below applies the bad-quality index instead.
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                'Range Check and Convert
                                SelectedIndex = CInt(dcDouble)
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            m_LastIndexDataType = UpdateDataTypes.IntegerNumber

                            ' Integer values are used directly as the index. With 5 items, the
                            ' value 7 throws and the bad-quality index is used.
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                'Range Check and Convert
                                SelectedIndex = i
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            m_LastIndexDataType = UpdateDataTypes.LogicalDiscrete

                            ' False selects item 0 and True selects item 1, so True needs at least
                            ' two items in the list.
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                'Convert
                                If bActualValue = True Then
                                    SelectedIndex = 1
                                Else
                                    SelectedIndex = 0
                                End If
                            End If

                        Case UpdateDataTypes.TextString

                            m_LastIndexDataType = UpdateDataTypes.TextString

                            ' Example: "3" selects item 3, "Open" selects item 1 and "" selects
                            ' item 0. "2.5" passes IsNumeric, but Convert.ToInt32 cannot parse it,
                            ' so the Catch applies the bad-quality index.
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                'Convert
                                If IsNumeric(sString) Then
                                    SelectedIndex = Convert.ToInt32(sString)
                                ElseIf sString <> "" Then
                                    SelectedIndex = 1
                                Else
                                    SelectedIndex = 0
                                End If
                            End If

                        Case UpdateDataTypes.LongInteger

                            'Range Check and Convert
                            Dim NewIndex As Integer
                            ' Converted before m_LastIndexDataType is updated, so a value outside
                            ' the Integer range, such as 5,000,000,000, throws here and leaves the
                            ' previously recorded type in place. The Catch then applies the
                            ' bad-quality index. The same order holds for the integer cases that
                            ' follow.
                            NewIndex = CInt(lLong)

                            m_LastIndexDataType = UpdateDataTypes.LongInteger

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.ULongInteger

                            'Range Check and Convert
                            Dim NewIndex As Integer
                            ' UInt64 values above 2,147,483,647 make CInt throw here.
                            NewIndex = CInt(ulLong)

                            m_LastIndexDataType = UpdateDataTypes.ULongInteger

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            'Range Check and Convert
                            Dim NewIndex As Integer
                            ' UInt32 values above 2,147,483,647 make CInt throw here as well.
                            NewIndex = CInt(uiInt)

                            m_LastIndexDataType = UpdateDataTypes.UIntegerNumber

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.ShortInteger

                            'Convert
                            Dim NewIndex As Integer
                            ' Int16 values always fit in an Integer, so only the SelectedIndex
                            ' range check can fail.
                            NewIndex = CInt(iShort)

                            m_LastIndexDataType = UpdateDataTypes.ShortInteger

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.UShortInteger

                            'Convert
                            Dim NewIndex As Integer
                            ' UInt16 values, at most 65,535, always fit in an Integer.
                            NewIndex = CInt(uiShort)

                            m_LastIndexDataType = UpdateDataTypes.UShortInteger

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.SByteInteger

                            'Convert
                            Dim NewIndex As Integer
                            ' SByte values from -128 to 127 fit; -1 clears the selection, and
                            ' other negative values make SelectedIndex throw.
                            NewIndex = CInt(sbSByte)

                            m_LastIndexDataType = UpdateDataTypes.SByteInteger

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.ByteInteger

                            'Convert
                            Dim NewIndex As Integer
                            ' Byte values from 0 to 255 always convert; only the item count can
                            ' reject them.
                            NewIndex = CInt(bByte)

                            m_LastIndexDataType = UpdateDataTypes.ByteInteger

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                        Case UpdateDataTypes.SingleFloat

                            m_LastIndexDataType = UpdateDataTypes.SingleFloat

                            'Convert
                            Dim NewIndex As Integer
                            ' Here the type is recorded first, unlike the integer cases. CInt
                            ' rounds half to even, so 1.5 selects item 2 and 0.5 selects item 0.
                            NewIndex = CInt(sSingle)

                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                SelectedIndex = NewIndex
                            End If

                    End Select

                Catch ex As Exception

                    ' Reached on overflow, parse failures and indexes outside the list.
                    ' m_LastIndexQuality stays True, so LostFocus will try the same value again.
                    If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                        SelectedIndex = m_SelectedIndexBadQualityIndex
                    End If

                End Try

            Else

                ' Bad-quality values are recorded too, so a LostFocus after one of them restores
                ' the bad-quality index.
                m_LastIndexValue = Value
                m_LastIndexQuality = False

                ' Same focus rule as above: a bad-quality index is held back while the user has
                ' the control focused.
                If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                    SelectedIndex = m_SelectedIndexBadQualityIndex
                End If

            End If

            ' Turns write-back on again for user changes made after this update.
            m_EnableSetValue = True

        End If

        If m_TextTagPath = FullTagPath Then

            ' The timestamp branch comes first and never looks at Quality or the value.
            If m_TextShowTimeStamp = True Then

                Try
                    ' If the format throws, Text is left as it was.
                    Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception

                End Try

            Else
                ' Bad quality and types that are not supported end in the Else branch with the
                ' bad-quality text.
                If Quality = True Then

                    Try

                        ' Each supported type has one case, so every good update sets Text.
                        Select Case DataType

                            Case UpdateDataTypes.DoubleFloat
                                ' Example with the default "0.000": 12.3456 shows "12.346".
                                Text = dcDouble.ToString(m_TextFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                Text = i.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If bActualValue = True Then
                                    Text = m_TextFormatBooleanTrue
                                Else
                                    Text = m_TextFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' With the default "{0}" the string is shown unchanged.
                                Text = String.Format(m_TextFormatString, sString)
                            Case UpdateDataTypes.LongInteger
                                ' All integer types share m_TextFormatInteger, so a signed and an
                                ' unsigned tag format alike.
                                Text = lLong.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Text = ulLong.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Text = uiInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Text = iShort.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Text = uiShort.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Text = sbSByte.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Text = bByte.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Single values use the float format as well.
                                Text = sSingle.ToString(m_TextFormatFloat)

                        End Select

                    Catch ex As Exception

                        ' Any formatting exception replaces the text with the bad-quality text.
                        Text = m_TextBadQualityText

                    End Try

                Else

                    ' Covers Nothing, types that are not supported and updates that arrive with
                    ' bad quality.
                    Text = m_TextBadQualityText

                End If
            End If
        End If

        ' Set when this update belongs to any ForeColor level. The cascade below runs only then,
        ' so updates for other tags leave ForeColor alone.
        Dim bForeColorSet As Boolean = False

        ' Level one: store whether the value counts as true and whether it is good. The color
        ' itself is chosen later from all five stored levels.
        If m_ForeColorTagPath = FullTagPath Then

            ' Set even for bad quality, so a level that turns bad also makes the cascade run
            ' again.
            bForeColorSet = True

            If Quality = True Then

                ' Marked good before conversion; the Catch marks it bad again if the Select Case
                ' throws.
                m_ForeColorTagV01Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            ' Truth rule shared by every level and by Enabled and Visible: a
                            ' number is true when nonzero, a Boolean as it is, a string when not
                            ' empty. So 0.0 and "" are false, while -1 and "0" are true.
                            If dcDouble <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            ' Any non-empty text counts as true, including "False" and "0".
                            If sString <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_ForeColorTagV01Quality = False

                End Try

            Else

                ' Bad quality only marks the level. Its last truth value is kept but ignored while
                ' its quality is False.
                m_ForeColorTagV01Quality = False

            End If

        End If

        ' Levels two to five update the same way. Each checks its own path, so one tag can sit on
        ' several levels at once.
        If m_ForeColorV02TagPath = FullTagPath Then

            bForeColorSet = True

            If Quality = True Then

                ' Level two is marked good before conversion, as level one is.
                m_ForeColorTagV02Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_ForeColorTagV02Quality = False

                End Try

            Else

                ' Level two now counts as bad, and the cascade stops here unless level one is
                ' configured, good and true.
                m_ForeColorTagV02Quality = False

            End If

        End If

        ' Level three, with the same truth rule.
        If m_ForeColorV03TagPath = FullTagPath Then

            bForeColorSet = True

            If Quality = True Then

                m_ForeColorTagV03Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_ForeColorTagV03Quality = False

                End Try

            Else

                m_ForeColorTagV03Quality = False

            End If

        End If

        ' Level four, with the same truth rule.
        If m_ForeColorV04TagPath = FullTagPath Then

            bForeColorSet = True

            If Quality = True Then

                m_ForeColorTagV04Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_ForeColorTagV04Quality = False

                End Try

            Else

                m_ForeColorTagV04Quality = False

            End If

        End If

        ' Level five, with the same truth rule.
        If m_ForeColorV05TagPath = FullTagPath Then

            bForeColorSet = True

            If Quality = True Then

                m_ForeColorTagV05Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_ForeColorTagV05Quality = False

                End Try

            Else

                m_ForeColorTagV05Quality = False

            End If

        End If

        ' Walk the levels from one to five. A level with an empty path is skipped, the first
        ' configured level with bad quality ends the walk with the bad-quality color, and the
        ' first configured level that is true ends it with its own color. Example: level one good
        ' and 0, level two unconfigured, level three good and 1 gives the level-three color.
        If bForeColorSet = True Then

            ' Fresh locals on every run; only the stored per-level fields carry over between
            ' updates.
            Dim bValid As Boolean = False
            Dim bV02Valid As Boolean = False
            Dim bV03Valid As Boolean = False
            Dim bV04Valid As Boolean = False
            Dim bV05Valid As Boolean = False
            ' Reset because the flag is shared with the BackColor cascade below.
            bOutOfServiceValue = False

            ' An empty level-one path skips straight to level two.
            If m_ForeColorTagPath <> "" Then
                If m_ForeColorTagV01Quality = True Then
                    If m_ForeColorTagV01Value = True Then
                        bValid = True
                    End If
                Else
                    ' A configured level one with bad quality decides the result even if lower
                    ' levels are true.
                    bOutOfServiceValue = True
                End If
            End If

            ' Later levels are looked at only while nothing has been decided, so a true level one
            ' wins even if level two has bad quality.
            If bOutOfServiceValue = False And bValid = False Then
                If m_ForeColorV02TagPath <> "" Then
                    If m_ForeColorTagV02Quality = True Then
                        If m_ForeColorTagV02Value = True Then
                            bV02Valid = True
                        End If
                    Else
                        bOutOfServiceValue = True
                    End If
                End If

                ' Level three is reached only when levels one and two left the result open.
                If bOutOfServiceValue = False And bV02Valid = False Then
                    If m_ForeColorV03TagPath <> "" Then
                        If m_ForeColorTagV03Quality = True Then
                            If m_ForeColorTagV03Value = True Then
                                bV03Valid = True
                            End If
                        Else
                            bOutOfServiceValue = True
                        End If
                    End If

                    ' Level four is reached only when levels one to three left it open.
                    If bOutOfServiceValue = False And bV03Valid = False Then
                        If m_ForeColorV04TagPath <> "" Then
                            If m_ForeColorTagV04Quality = True Then
                                If m_ForeColorTagV04Value = True Then
                                    bV04Valid = True
                                End If
                            Else
                                bOutOfServiceValue = True
                            End If
                        End If

                        ' Level five is the last chance before the False color.
                        If bOutOfServiceValue = False And bV04Valid = False Then
                            If m_ForeColorV05TagPath <> "" Then
                                If m_ForeColorTagV05Quality = True Then
                                    If m_ForeColorTagV05Value = True Then
                                        bV05Valid = True
                                    End If
                                Else
                                    bOutOfServiceValue = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Bad quality is tested first, then the levels in order. The shared False color is
            ' used when all configured levels are good and false.
            If bOutOfServiceValue = True Then
                ForeColor = m_ForeColorBadQualityColor
            ElseIf bValid = True Then
                ForeColor = m_ForeColorTrue
            ElseIf bV02Valid = True Then
                ForeColor = m_ForeColorV02True
            ElseIf bV03Valid = True Then
                ForeColor = m_ForeColorV03True
            ElseIf bV04Valid = True Then
                ForeColor = m_ForeColorV04True
            ElseIf bV05Valid = True Then
                ForeColor = m_ForeColorV05True
            Else
                ' Also reached when the matching paths are configured but every one of them is
                ' false.
                ForeColor = m_ForeColorFalse
            End If

        End If

        ' The same cascade for BackColor, with its own level fields and colors.
        Dim bBackColorSet As Boolean = False

        ' BackColor level one: store its truth value and quality for the cascade.
        If m_BackColorTagPath = FullTagPath Then

            bBackColorSet = True

            If Quality = True Then

                ' Marked good before conversion; the Catch marks it bad if the conversion throws.
                m_BackgroundTagV01Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            ' Non-empty text counts as true, including "0".
                            If sString <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_BackgroundTagV01Quality = False

                End Try

            Else

                ' Level one now counts as bad, so the cascade will choose the bad-quality color.
                m_BackgroundTagV01Quality = False

            End If

        End If

        ' BackColor level two, handled like level one.
        If m_BackColorV02TagPath = FullTagPath Then

            bBackColorSet = True

            If Quality = True Then

                m_BackgroundTagV02Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_BackgroundTagV02Quality = False

                End Try

            Else

                m_BackgroundTagV02Quality = False

            End If

        End If

        ' BackColor level three, handled the same way.
        If m_BackColorV03TagPath = FullTagPath Then

            bBackColorSet = True

            If Quality = True Then

                m_BackgroundTagV03Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_BackgroundTagV03Quality = False

                End Try

            Else

                m_BackgroundTagV03Quality = False

            End If

        End If

        ' BackColor level four, handled the same way.
        If m_BackColorV04TagPath = FullTagPath Then

            bBackColorSet = True

            If Quality = True Then

                m_BackgroundTagV04Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_BackgroundTagV04Quality = False

                End Try

            Else

                m_BackgroundTagV04Quality = False

            End If

        End If

        ' BackColor level five, handled the same way.
        If m_BackColorV05TagPath = FullTagPath Then

            bBackColorSet = True

            If Quality = True Then

                m_BackgroundTagV05Quality = True

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.TextString

                            If sString <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    m_BackgroundTagV05Quality = False

                End Try

            Else

                m_BackgroundTagV05Quality = False

            End If

        End If

        ' Example: level one good and true with level two bad gives m_BackColorTrue, because the
        ' walk stops at level one. Level one good and false with level two bad gives the
        ' bad-quality color, even if level three is true.
        If bBackColorSet = True Then

            Dim bValid As Boolean = False
            Dim bV02Valid As Boolean = False
            Dim bV03Valid As Boolean = False
            Dim bV04Valid As Boolean = False
            Dim bV05Valid As Boolean = False
            ' Reset here, since the ForeColor cascade above may have left it True.
            bOutOfServiceValue = False

            ' An unconfigured level one is skipped and never counts as bad.
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality = True Then
                    If m_BackgroundTagV01Value = True Then
                        bValid = True
                    End If
                Else
                    bOutOfServiceValue = True
                End If
            End If

            ' Later levels are looked at only while the result is still open.
            If bOutOfServiceValue = False And bValid = False Then
                If m_BackColorV02TagPath <> "" Then
                    If m_BackgroundTagV02Quality = True Then
                        If m_BackgroundTagV02Value = True Then
                            bV02Valid = True
                        End If
                    Else
                        bOutOfServiceValue = True
                    End If
                End If

                If bOutOfServiceValue = False And bV02Valid = False Then
                    If m_BackColorV03TagPath <> "" Then
                        If m_BackgroundTagV03Quality = True Then
                            If m_BackgroundTagV03Value = True Then
                                bV03Valid = True
                            End If
                        Else
                            bOutOfServiceValue = True
                        End If
                    End If

                    If bOutOfServiceValue = False And bV03Valid = False Then
                        If m_BackColorV04TagPath <> "" Then
                            If m_BackgroundTagV04Quality = True Then
                                If m_BackgroundTagV04Value = True Then
                                    bV04Valid = True
                                End If
                            Else
                                bOutOfServiceValue = True
                            End If
                        End If

                        If bOutOfServiceValue = False And bV04Valid = False Then
                            If m_BackColorV05TagPath <> "" Then
                                If m_BackgroundTagV05Quality = True Then
                                    If m_BackgroundTagV05Value = True Then
                                        bV05Valid = True
                                    End If
                                Else
                                    bOutOfServiceValue = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The same order of outcomes as ForeColor: bad quality, then levels one to five, then
            ' the False color.
            If bOutOfServiceValue = True Then
                BackColor = m_BackColorBadQualityColor
            ElseIf bValid = True Then
                BackColor = m_BackColorTrue
            ElseIf bV02Valid = True Then
                BackColor = m_BackColorV02True
            ElseIf bV03Valid = True Then
                BackColor = m_BackColorV03True
            ElseIf bV04Valid = True Then
                BackColor = m_BackColorV04True
            ElseIf bV05Valid = True Then
                BackColor = m_BackColorV05True
            Else
                ' Used when every configured BackColor level has good quality and is false.
                BackColor = m_BackColorFalse
            End If

        End If

        ' Enabled is set directly from this update. It has no cascade and no stored state.
        If m_EnabledTagPath = FullTagPath Then

            If Quality = True Then

                Try

                    ' The same truth rule as the color levels, mapped through m_EnabledOnTrue.
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                ' With m_EnabledOnTrue False the mapping flips: 0 enables the
                                ' control and any nonzero value disables it.
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.TextString

                            ' Any non-empty string, even "0" or "False", counts as true here.
                            If sString <> "" Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If

                    End Select

                Catch ex As Exception

                    ' Conversion errors fall back to the bad-quality Enabled state.
                    Enabled = m_EnabledBadQualityEnabled

                End Try

            Else
                ' Bad quality sets the configured fallback state.
                Enabled = m_EnabledBadQualityEnabled
            End If

        End If

        ' Left is computed as CInt(Int(value * Gain) + Offset) for every supported type, after the
        ' value is turned into a Double.
        If m_Location_X_TagPath = FullTagPath Then

            If Quality = True Then

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            ' Example: 12.7 with gain 2 and offset 10 gives Int(25.4) + 10 = 35.
                            ' CInt throws if the result lies outside the Integer range, and the
                            ' Catch then uses the bad-quality position.
                            Dim NewLeft As Integer = CInt(Int(dcDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.IntegerNumber

                            ' Integer values are widened to Double first, so a fractional gain
                            ' works on them too.
                            Dim dcInt As Double = CDbl(i)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.LogicalDiscrete

                            ' A Boolean maps to 1 or 0 before gain and offset, so True with gain
                            ' 50 and offset 10 gives 60, and False gives 10.
                            Dim dcInt As Double

                            If bActualValue = True Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.TextString

                            'Range Check and Convert
                            Dim dcInt As Double

                            If IsNumeric(sString) Then
                                dcInt = Convert.ToDouble(sString)
                            ElseIf sString <> "" Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.LongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            ' Int64 goes through Double, which holds integers exactly only up to
                            ' 2^53, before gain and offset are applied.
                            dcInt = CDbl(lLong)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.ULongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            ' UInt64 is converted to Double the same way.
                            dcInt = CDbl(ulLong)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.UIntegerNumber

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiInt)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.ShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(iShort)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.UShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiShort)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.SByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(sbSByte)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.ByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(bByte)
                            Dim NewLeft As Integer = CInt(Int(dcInt * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                        Case UpdateDataTypes.SingleFloat

                            ' Single times a Double gain is worked out in Double, then floored.
                            Dim NewLeft As Integer = CInt(Int(sSingle * m_Location_X_Gain) + m_Location_X_Offset)
                            Left = NewLeft

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    Left = m_Location_X_BadQualityPosition

                End Try

            Else

                ' Bad quality moves the control to the configured X position.
                Left = m_Location_X_BadQualityPosition

            End If

        End If

        ' The same conversion for Top.
        If m_Location_Y_TagPath = FullTagPath Then

            If Quality = True Then

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            ' Example: value 100, gain 0.5 and offset 20 give Int(50.0) + 20 = 70.
                            Dim NewTop As Integer = CInt(Int(dcDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.IntegerNumber

                            Dim dcInt As Double = CDbl(i)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.LogicalDiscrete

                            Dim dcInt As Double

                            If bActualValue = True Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.TextString

                            'Range Check and Convert
                            Dim dcInt As Double

                            If IsNumeric(sString) Then
                                ' Fractional text works here too: "40.8" with gain 1 gives Top 40.
                                dcInt = Convert.ToDouble(sString)
                            ElseIf sString <> "" Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.LongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            ' Large Int64 values can make the final CInt throw, which ends in the
                            ' bad-quality position.
                            dcInt = CDbl(lLong)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.ULongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(ulLong)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.UIntegerNumber

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiInt)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.ShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(iShort)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.UShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiShort)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.SByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(sbSByte)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.ByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(bByte)
                            Dim NewTop As Integer = CInt(Int(dcInt * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                        Case UpdateDataTypes.SingleFloat

                            Dim NewTop As Integer = CInt(Int(sSingle * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Top = NewTop

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    Top = m_Location_Y_BadQualityPosition

                End Try

            Else

                ' Bad quality moves the control to the configured Y position.
                Top = m_Location_Y_BadQualityPosition

            End If

        End If

        ' The same conversion for Width.
        If m_Size_Width_TagPath = FullTagPath Then

            If Quality = True Then

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            ' Example: 7.9 with gain 15 and offset 40 gives Int(118.5) + 40 = 158.
                            Dim NewWidth As Integer = CInt(Int(dcDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.IntegerNumber

                            Dim dcInt As Double = CDbl(i)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.LogicalDiscrete

                            Dim dcInt As Double

                            If bActualValue = True Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.TextString

                            'Range Check and Convert
                            Dim dcInt As Double

                            If IsNumeric(sString) Then
                                ' Fractional text is accepted, as for Location.
                                dcInt = Convert.ToDouble(sString)
                            ElseIf sString <> "" Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.LongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            ' Int64 values go through Double before scaling.
                            dcInt = CDbl(lLong)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.ULongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(ulLong)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.UIntegerNumber

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiInt)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.ShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(iShort)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.UShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiShort)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.SByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(sbSByte)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.ByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(bByte)
                            Dim NewWidth As Integer = CInt(Int(dcInt * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                        Case UpdateDataTypes.SingleFloat

                            Dim NewWidth As Integer = CInt(Int(sSingle * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Width = NewWidth

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    Width = m_Size_Width_BadQualityWidth

                End Try

            Else

                ' Bad quality sets the configured width.
                Width = m_Size_Width_BadQualityWidth

            End If

        End If

        ' The same conversion for Height.
        If m_Size_Height_TagPath = FullTagPath Then

            If Quality = True Then

                Try
                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            ' Example: 22.5 with gain 2 and offset 0 gives Int(45.0) = 45.
                            Dim NewHeight As Integer = CInt(Int(dcDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.IntegerNumber

                            Dim dcInt As Double = CDbl(i)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.LogicalDiscrete

                            Dim dcInt As Double

                            If bActualValue = True Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.TextString

                            'Range Check and Convert
                            Dim dcInt As Double

                            If IsNumeric(sString) Then
                                ' Fractional text is accepted, as for Width.
                                dcInt = Convert.ToDouble(sString)
                            ElseIf sString <> "" Then
                                dcInt = 1
                            Else
                                dcInt = 0
                            End If

                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.LongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            ' Int64 values go through Double before scaling.
                            dcInt = CDbl(lLong)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.ULongInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(ulLong)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.UIntegerNumber

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiInt)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.ShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(iShort)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.UShortInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(uiShort)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.SByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(sbSByte)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.ByteInteger

                            'Range Check and Convert
                            Dim dcInt As Double
                            dcInt = CDbl(bByte)
                            Dim NewHeight As Integer = CInt(Int(dcInt * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                        Case UpdateDataTypes.SingleFloat

                            Dim NewHeight As Integer = CInt(Int(sSingle * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Height = NewHeight

                    End Select

                Catch ex As Exception

                    'unexpected error here
                    'probably invalid variant type.
                    Height = m_Size_Height_BadQualityHeight

                End Try

            Else

                ' Bad quality sets the configured height.
                Height = m_Size_Height_BadQualityHeight

            End If

        End If

        ' Tag follows the Text logic with its own formats, writing into the Tag property.
        If m_TagTagPath = FullTagPath Then

            ' As with Text, timestamp mode ignores the quality and the value.
            If m_TagShowTimeStamp = True Then

                Try
                    ' A format that throws leaves Tag unchanged.
                    Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception

                End Try

            Else
                ' Bad quality and types that are not supported end in the Else branch with the
                ' bad-quality text.
                If Quality = True Then

                    Try

                        Select Case DataType

                            Case UpdateDataTypes.DoubleFloat
                                ' Example with "0.000": 2.5 stores "2.500".
                                Tag = dcDouble.ToString(m_TagFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                Tag = i.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If bActualValue = True Then
                                    Tag = m_TagFormatBooleanTrue
                                Else
                                    Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' Strings are stored unchanged; there is no string format for Tag.
                                Tag = sString
                            Case UpdateDataTypes.LongInteger
                                Tag = lLong.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Tag = ulLong.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Tag = uiInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Tag = iShort.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Tag = uiShort.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Tag = sbSByte.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Tag = bByte.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                Tag = sSingle.ToString(m_TagFormatFloat)

                        End Select

                    Catch ex As Exception

                        ' A formatting exception stores the bad-quality text.
                        Tag = m_TagBadQualityText

                    End Try

                Else

                    ' Bad quality stores the bad-quality text.
                    Tag = m_TagBadQualityText

                End If
            End If
        End If

        ' Visible is set directly from this update, like Enabled.
        If m_VisibleTagPath = FullTagPath Then

            If Quality = True Then

                Try

                    Select Case DataType

                        Case UpdateDataTypes.DoubleFloat

                            If dcDouble <> 0 Then
                                ' With m_VisibleOnTrue True, value 1 shows the control and value 0
                                ' hides it; with False the result is inverted.
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.IntegerNumber

                            If i <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.LogicalDiscrete

                            If bActualValue = True Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.TextString

                            ' Any non-empty string counts as true, even "0".
                            If sString <> "" Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.LongInteger

                            If lLong <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.ULongInteger

                            If ulLong <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.UIntegerNumber

                            If uiInt <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.ShortInteger

                            If iShort <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.UShortInteger

                            If uiShort <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.SByteInteger

                            If sbSByte <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.ByteInteger

                            If bByte <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.SingleFloat

                            If sSingle <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If

                    End Select

                Catch ex As Exception

                    ' Conversion errors use the bad-quality visibility.
                    Visible = m_VisibleBadQualityVisible

                End Try

            Else

                ' Bad quality uses the configured visibility.
                Visible = m_VisibleBadQualityVisible

            End If

        End If

    End Sub

    ''' <summary>
    ''' Collects the non-empty paths in a fixed order: SelectedIndex, Text, BackColor, Enabled,
    ''' ForeColor, X, Y, Width, Height, Tag, Visible, then BackColor levels two to five and
    ''' ForeColor levels two to five. Empty paths are left out and duplicates are kept.
    ''' </summary>
    Private Function ListOfTagPaths() As String()

        ' An upper bound of -1 gives a zero-length array, so GetLength(0) starts at 0 and an
        ' unbound control returns an empty array, which StartRuntime checks.
        Dim AllTagPaths(-1) As String

        If m_SelectedIndexTagPath <> "" Then
            ' Grows the array by one: with n entries, ReDim Preserve to upper bound n makes n + 1
            ' slots, and the next line fills index n. Example: from 2 entries the array grows to 3
            ' and the path goes into index 2.
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            ' Index GetLength(0) - 1 is the slot just added.
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_SelectedIndexTagPath
        End If

        If m_TextTagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_TextTagPath
        End If

        If m_BackColorTagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorTagPath
        End If

        If m_EnabledTagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_EnabledTagPath
        End If

        If m_ForeColorTagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorTagPath
        End If

        If m_Location_X_TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Location_X_TagPath
        End If

        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Location_Y_TagPath
        End If

        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Size_Width_TagPath
        End If

        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Size_Height_TagPath
        End If

        If m_TagTagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_TagTagPath
        End If

        If m_VisibleTagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_VisibleTagPath
        End If

        'Extra Priority Levels
        If m_BackColorV02TagPath <> "" Then
            ' The extra color levels come after the single-level bindings, in the same grow-by-one
            ' pattern.
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV02TagPath
        End If

        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV03TagPath
        End If

        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV04TagPath
        End If

        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV05TagPath
        End If

        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If

        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If

        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If

        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If

        ' Returns the array even when it is empty; StartRuntime treats length 0 as nothing to
        ' register.
        ListOfTagPaths = AllTagPaths

    End Function

    ''' <summary>
    ''' Marks focus, so index updates can be held back and user changes can be written back.
    ''' </summary>
    Private Sub OPCControlsComboBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

        ' From here on SelectedIndexChanged accepts changes, as long as m_EnableSetValue is True.
        m_HasFocus = True

    End Sub

    ''' <summary>
    ''' Applies the index value that was held back while the control had focus.
    ''' </summary>
    Private Sub OPCControlsComboBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus

        ' Cleared first, so the SelectedIndex assignments below fail the m_HasFocus test in
        ' SelectedIndexChanged and are not written to the tag.
        m_HasFocus = False

        ' Nothing to restore when SelectedIndex is unbound.
        If m_SelectedIndexTagPath <> "" Then

            'We got the LostFocus event.  Update on LostFocus
            Dim bActualValue As Boolean = False
            ' Typed locals whose GetType results are compared with the stored value's type.
            Dim dcDouble As Double = 0
            Dim ComboboxIndex As Integer = 0
            Dim sString As String = ""

            ' Re-applies the last value received while the control was focused. m_LastIndexQuality
            ' True implies m_LastIndexValue is not Nothing, because SetFinalValues treats Nothing
            ' as bad quality. Double, Integer, Boolean and String have their own rules here; any
            ' other type is converted to an index with Convert.ToInt32.
            If m_LastIndexQuality = True Then

                Try

                    If m_LastIndexValue.GetType() Is dcDouble.GetType Then
                        'Actual - Double
                        dcDouble = CDbl(m_LastIndexValue)
                        ' The same rounding as in SetFinalValues: 2.5 restores index 2 and 3.5
                        ' restores index 4.
                        ComboboxIndex = CInt(dcDouble)
                        SelectedIndex = ComboboxIndex
                    ElseIf m_LastIndexValue.GetType Is ComboboxIndex.GetType Then
                        'Actual - Integer
                        ComboboxIndex = CInt(m_LastIndexValue)
                        ' An Integer value is restored as the index, and the Catch handles values
                        ' outside the list.
                        SelectedIndex = ComboboxIndex
                    ElseIf m_LastIndexValue.GetType Is bActualValue.GetType Then
                        'Actual - Boolean
                        bActualValue = CBool(m_LastIndexValue)
                        ' True restores item 1 and False restores item 0, as in SetFinalValues.
                        If bActualValue = True Then
                            ComboboxIndex = 1
                        Else
                            ComboboxIndex = 0
                        End If
                        SelectedIndex = ComboboxIndex
                    ElseIf m_LastIndexValue.GetType Is sString.GetType Then
                        'Actual - String
                        sString = CStr(m_LastIndexValue)
                        If IsNumeric(sString) Then
                            ' "4" restores index 4, "Closed" restores index 1 and "" restores
                            ' index 0. "4.5" throws, and the Catch uses the bad-quality index.
                            ComboboxIndex = Convert.ToInt32(sString)
                        ElseIf sString <> "" Then
                            ComboboxIndex = 1
                        Else
                            ComboboxIndex = 0
                        End If
                        SelectedIndex = ComboboxIndex
                    Else
                        ' Covers Int64, UInt64, UInt32, Int16, UInt16, SByte, Byte and Single.
                        ' Convert.ToInt32 throws for values outside the Integer range and rounds a
                        ' Single half to even.
                        ComboboxIndex = Convert.ToInt32(m_LastIndexValue)
                        SelectedIndex = ComboboxIndex
                    End If

                Catch ex As Exception

                    ' Covers conversion errors and indexes outside the item list.
                    SelectedIndex = m_SelectedIndexBadQualityIndex

                End Try

            Else

                ' The last value had bad quality or none has arrived, so the first LostFocus
                ' before any update shows the bad-quality index.
                SelectedIndex = m_SelectedIndexBadQualityIndex

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes a user's choice back to the SelectedIndex tag, in the tag's own data type.
    ''' </summary>
    Private Sub OPCControlsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged

        ' Exits for changes made by code, when write-back is off, and for any change while the
        ' control is not focused.
        If m_EnableSetValue = False Or m_HasFocus = False Then
            Exit Sub
        End If

        ' Both the user switch and a bound SelectedIndex path are required.
        If (m_SetValue = True) And (m_SelectedIndexTagPath <> "") Then

            'Try to set the OPC Systems Tag.

            Dim bSetValue As Boolean = False
            ' Copied before the Try so the error message can name the path.
            Dim sTagPath As String = m_SelectedIndexTagPath
            Dim oValue As Object

            Try

                ' m_LastIndexDataType is the type of the last good value received, so the write
                ' keeps the tag's type. Example: after an Int16 update, choosing item 3 writes
                ' Int16 3.
                Select Case m_LastIndexDataType

                    Case UpdateDataTypes.DoubleFloat
                        ' The Integer index widens to Double without loss.
                        Dim dcValue As Double = SelectedIndex
                        oValue = dcValue
                        bSetValue = True

                    Case UpdateDataTypes.IntegerNumber
                        ' The index is written as it is.
                        Dim iValue As Integer = SelectedIndex
                        oValue = iValue
                        bSetValue = True

                    Case UpdateDataTypes.LogicalDiscrete
                        ' Index 0 and -1, no selection, write False; any index above 0 writes
                        ' True.
                        If SelectedIndex > 0 Then
                            Dim bValue As Boolean = True
                            oValue = bValue
                        Else
                            Dim bValue As Boolean = False
                            oValue = bValue
                        End If
                        bSetValue = True

                    Case UpdateDataTypes.TextString
                        ' Index 2 is written as the string "2".
                        Dim sValue As String = SelectedIndex.ToString
                        oValue = sValue
                        bSetValue = True

                    Case UpdateDataTypes.LongInteger
                        ' Widening to Int64 never fails.
                        Dim lValue As Int64 = SelectedIndex
                        oValue = lValue
                        bSetValue = True

                    Case UpdateDataTypes.ULongInteger
                        ' Under VB's default overflow checks some indexes cannot convert.
                        ' Examples: -1 (no selection) into UInt64, UInt32, UInt16 or Byte, or an
                        ' index above 127 into SByte. The conversion throws, the Catch reports
                        ' it to the operator, and nothing is written.
                        Dim ulValue As UInt64 = SelectedIndex
                        oValue = ulValue
                        bSetValue = True

                    Case UpdateDataTypes.UIntegerNumber
                        Dim uiValue As UInt32 = SelectedIndex
                        oValue = uiValue
                        bSetValue = True

                    Case UpdateDataTypes.ShortInteger
                        ' An index above 32,767 cannot convert to Int16 and ends in the Catch.
                        Dim iValue As Int16 = SelectedIndex
                        oValue = iValue
                        bSetValue = True

                    Case UpdateDataTypes.UShortInteger
                        Dim uiValue As UInt16 = SelectedIndex
                        oValue = uiValue
                        bSetValue = True

                    Case UpdateDataTypes.SByteInteger
                        Dim sbValue As SByte = SelectedIndex
                        oValue = sbValue
                        bSetValue = True

                    Case UpdateDataTypes.ByteInteger
                        Dim bValue As Byte = SelectedIndex
                        oValue = bValue
                        bSetValue = True

                    Case UpdateDataTypes.SingleFloat
                        ' Item indexes convert to Single exactly well beyond any practical list
                        ' size.
                        Dim sValue As Single = SelectedIndex
                        oValue = sValue
                        bSetValue = True

                    ' NotSet, before any good value has arrived, falls here and writes the index
                    ' as a Double.
                    Case Else
                        Dim dcValue As Double = SelectedIndex
                        oValue = dcValue
                        bSetValue = True

                End Select

                ' Every case above sets the flag, so the write runs whenever the conversion
                ' succeeds.
                If bSetValue = True Then

                    ' One-element arrays: the tag at index 0 pairs with the value at index 0.
                    Dim sOPCTagsx(0) As String
                    Dim vOPCValuesx(0) As Object

                    sOPCTagsx(0) = sTagPath
                    vOPCValuesx(0) = oValue

                    ' The operator-event settings go as one-element arrays lined up with the tag
                    ' array.
                    If m_SetValueOperatorEvent = True Then

                        Dim sOperatorEventDescription(0) As String
                        Dim iOperatorEventPriority(0) As Integer
                        Dim sOperatorEventGroup(0) As String

                        sOperatorEventDescription(0) = m_SetValueOperatorEventDescription
                        iOperatorEventPriority(0) = m_SetValueOperatorEventPriority
                        sOperatorEventGroup(0) = m_SetValueOperatorEventGroup

                        ' This overload receives the event description, priority and group arrays
                        ' together with the tag and value.
                        WriteTags(sOPCTagsx, vOPCValuesx, False, Nothing, True, sOperatorEventDescription, iOperatorEventPriority, sOperatorEventGroup, "", "")

                    Else

                        ' The plain overload receives only the tag and value arrays plus two empty
                        ' strings.
                        WriteTags(sOPCTagsx, vOPCValuesx, "", "")

                    End If

                End If

            Catch ex As Exception

                ' Conversion and write failures are shown to the user with the path and the
                ' exception message. The selection stays as the user left it.
                System.Windows.Forms.MessageBox.Show("The selection could not be written to " & sTagPath & "." & vbCrLf & ex.Message, "Write Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)

            End Try

        End If

    End Sub

#End Region

End Class
