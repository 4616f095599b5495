Imports System.ComponentModel
Imports System.Security.Cryptography
Imports OPCSystemsInterface

''' <summary>
''' A TextBox that registers its configured tag paths with ModuleOPCSystems under a per-instance
''' GUID. It applies incoming values on the UI thread to Text, colours, position, size, Tag, Enabled
''' and Visible. It writes operator input back on Enter or through a keypad dialog.
''' </summary>
<ToolboxBitmap(GetType(TextBox))> Public Class OPCControlsTextBox
    Inherits System.Windows.Forms.TextBox
    ''' <summary>
    ''' This key ties the registration made in StartRuntime to its removal in Dispose.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' False until StartRuntime first calls AddControlGUID with a non-empty path list. UpdateValues
    ''' drops every update while it is False. Dispose removes the registration only when it is True,
    ''' so a box that never had a tag path never calls RemoveControlGUID.
    ''' </summary>
    Private m_InRuntime As Boolean
    ''' <summary>
    ''' The numbers are explicit and the names set which dialog opens in Click. KeyPadEntryFloat is
    ''' the default used by the serialisation check.
    ''' </summary>
    Public Enum KeyPadTypes
        KeyPadEntryFloat = 0
        ''' <summary>
        ''' Same dialog with the decimal-point button hidden. The entry is written as an Integer
        ''' from Convert.ToInt32, so "70000" passes and "3000000000" fails with the number error
        ''' dialog.
        ''' </summary>
        KeyPadEntryInteger = 1
        ''' <summary>
        ''' Written as a Boolean. Text accepted by Convert.ToBoolean passes, and so does exactly
        ''' "1", "-1" or "0". Any other entry, "2" for example, opens the number error dialog and
        ''' nothing is written.
        ''' </summary>
        KeyPadEntryDiscrete = 2
        ''' <summary>
        ''' Written as the string typed in the dialog, with no numeric check, so an empty entry is
        ''' written as an empty string.
        ''' </summary>
        KeyPadEntryText = 3
        ''' <summary>
        ''' Opens FormKeyboard in place of a keypad. The text comes back unchanged and is written as
        ''' a String.
        ''' </summary>
        KeyBoardTextSmall = 4
        ''' <summary>
        ''' Opens FormKeyboardMedium. The text handling is the same as for KeyBoardTextSmall.
        ''' </summary>
        KeyBoardTextMedium = 5
        ''' <summary>
        ''' The four Small members repeat the first four members but show FormDataEntrySmall.
        ''' Parsing, error dialogs and the written type are unchanged.
        ''' </summary>
        KeyPadEntrySmallFloat = 6
        ''' <summary>
        ''' Same as KeyPadEntryInteger, on the small dialog with its decimal-point button hidden.
        ''' </summary>
        KeyPadEntrySmallInteger = 7
        ''' <summary>
        ''' Same as KeyPadEntryDiscrete, on the small dialog.
        ''' </summary>
        KeyPadEntrySmallDiscrete = 8
        ''' <summary>
        ''' Same as KeyPadEntryText, on the small dialog.
        ''' </summary>
        KeyPadEntrySmallText = 9
    End Enum
    ''' <summary>
    ''' NotSet is used only as the starting value of m_LastTextDataType.
    ''' </summary>
    Private Enum UpdateDataTypes
        NotSet = -1
        ''' <summary>
        ''' Every member except NotSet names one exact runtime type that SetFinalValues tests with
        ''' GetType Is. A new type therefore needs a member here, a test there, and a Case in every
        ''' Select on this enum, or it falls through as bad quality or an empty Case Else.
        ''' </summary>
        DoubleFloat = 0
        ''' <summary>
        ''' Matched only for a boxed Single. A boxed Double always goes to DoubleFloat, because the
        ''' type test is exact.
        ''' </summary>
        SingleFloat = 1
        ''' <summary>
        ''' Range -128 to 127. With unity scaling, Enter parses through Convert.ToSByte, so "200"
        ''' throws and shows the write error message.
        ''' </summary>
        SByteInteger = 2
        ''' <summary>
        ''' Range 0 to 255. On Enter, "-1" or "256" throws OverflowException, and nothing is
        ''' written.
        ''' </summary>
        ByteInteger = 3
        ''' <summary>
        ''' Range -32768 to 32767. Values are widened to Double only when the gain or offset is not
        ''' unity.
        ''' </summary>
        ShortInteger = 4
        ''' <summary>
        ''' Range 0 to 65535. Enter with unity scaling uses Convert.ToUInt16.
        ''' </summary>
        UShortInteger = 5
        ''' <summary>
        ''' A 32-bit Integer. This is the only integer member that appears in the Click keypads, as
        ''' KeyPadEntryInteger.
        ''' </summary>
        IntegerNumber = 6
        ''' <summary>
        ''' Range 0 to 4294967295. A scaled display goes through Double, which holds every UInteger
        ''' exactly.
        ''' </summary>
        UIntegerNumber = 7
        ''' <summary>
        ''' A Long shown with unity scaling keeps every digit. Once scaled it passes through Double,
        ''' so 9007199254740993 becomes 9007199254740992 before gain and offset are applied.
        ''' </summary>
        LongInteger = 8
        ''' <summary>
        ''' The same precision limit applies to ULong. Its maximum, 18446744073709551615, rounds to
        ''' 18446744073709551616 as a Double before scaling.
        ''' </summary>
        ULongInteger = 9
        ''' <summary>
        ''' True and False count as 1 and 0 wherever a number is needed: scaled text, position, size
        ''' and the range check.
        ''' </summary>
        LogicalDiscrete = 10
        TextString = 11
    End Enum
    ''' <summary>
    ''' Empty means no Text binding. ListOfTagPaths skips it, KeyDown and Click write nothing, and
    ''' LostFocus leaves Text alone. Updates are matched to it by plain string equality with
    ''' FullTagPath.
    ''' </summary>
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' This text is shown on bad quality and also stored as m_LastTextValue when a new Text path is
    ''' assigned.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' A .NET custom numeric format. It formats Double and Single values, every scaled integer or
    ''' Boolean, and the limits shown in range messages. Example: 3.14159 gives "3.142", with the
    ''' current culture's decimal separator.
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    ''' <summary>
    ''' Used for the integer types only with unity scaling. With "0", 1234 shows "1234", and with
    ''' "0.00" it shows "1234.00".
    ''' </summary>
    Private m_TextFormatInteger As String = "0"
    ''' <summary>
    ''' Shown for a True value with unity scaling. On Enter the typed text is also compared with it,
    ''' ignoring case, so typing it sends True.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    ''' <summary>
    ''' The False counterpart. Enter tests the True text first, so when both texts are equal
    ''' ignoring case, Enter always sends True.
    ''' </summary>
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' Passed to String.Format with the string value as argument {0}. Example: "Level {0} m" and
    ''' "12" show "Level 12 m".
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    ''' <summary>
    ''' With the default True, live updates do not overwrite what the operator is typing. The cached
    ''' value appears on LostFocus.
    ''' </summary>
    Private m_TextDisableUpdateWithFocus As Boolean = True
    ''' <summary>
    ''' Checked together with the Enter key code in KeyDown. When it is False, the operator can
    ''' still type in the box, but nothing is written and the typed text is replaced on LostFocus.
    ''' </summary>
    Private m_TextSendValueOnEnter As Boolean = True
    ''' <summary>
    ''' When True, every Click on the box opens the dialog chosen by m_TextSendKeyPadType before
    ''' anything is written.
    ''' </summary>
    Private m_TextSendValueWithKeyboardOnClick As Boolean = False
    ''' <summary>
    ''' Each of the ten KeyPadTypes members has its own Case in Click. A value outside 0 to 9
    ''' matches no Case, so no dialog opens and nothing is written.
    ''' </summary>
    Private m_TextSendKeyPadType As OPCControlsTextBox.KeyPadTypes = OPCControlsTextBox.KeyPadTypes.KeyPadEntryFloat
    ''' <summary>
    ''' When True, both write paths call the WriteTags overload that also takes description,
    ''' priority and group arrays.
    ''' </summary>
    Private m_TextSendValueOperatorEvent As Boolean = False
    ''' <summary>
    ''' Placed unchanged in the one-element description array for the operator event.
    ''' </summary>
    Private m_TextSendValueOperatorEventDescription As String = ""
    ''' <summary>
    ''' Placed unchanged in the one-element priority array. No range is checked here.
    ''' </summary>
    Private m_TextSendValueOperatorEventPriority As Integer = 0
    ''' <summary>
    ''' Placed unchanged in the one-element group array.
    ''' </summary>
    Private m_TextSendValueOperatorEventGroup As String = "Operator Events"
    ''' <summary>
    ''' Used by both Enter and Click. The check runs only after a value has been converted
    ''' successfully.
    ''' </summary>
    Private m_TextSendValueRangeEnable As Boolean = False
    ''' <summary>
    ''' Compared with a strict greater-than, so with the defaults 100 passes and 100.5 is rejected.
    ''' </summary>
    Private m_TextSendValueRangeHigh As Double = 100
    ''' <summary>
    ''' Compared with a strict less-than, so 0 passes and -0.001 is rejected.
    ''' </summary>
    Private m_TextSendValueRangeLow As Double = 0
    ''' <summary>
    ''' Read in SetFinalValues and LostFocus. In this mode Text shows the time stamp, and
    ''' SetFinalValues skips the value formatting entirely.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' In a .NET custom date format, "/" and ":" stand for the current culture's separators and
    ''' "fff" gives milliseconds. A time of 14 hours 5 minutes 9.123 seconds therefore ends in
    ''' "14:05:09.123".
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    ''' <summary>
    ''' Applied as value * gain + offset for display, and undone as (entry - offset) / gain on
    ''' Enter. Any gain other than exactly 1, even 1.0000001, moves integer and Boolean values to
    ''' the float format.
    ''' </summary>
    Private m_TextGain As Double = 1
    ''' <summary>
    ''' Added after the gain. Example: a raw 20 with gain 1 and offset -273.15 shows "-253.150", and
    ''' entering -253.15 writes back 20.
    ''' </summary>
    Private m_TextOffset As Double = 0
    ''' <summary>
    ''' NotSet lasts until the first good Text value. In that state Enter falls to Case Else and
    ''' writes a Double.
    ''' </summary>
    Private m_LastTextDataType As UpdateDataTypes = UpdateDataTypes.NotSet
    ''' <summary>
    ''' Nothing until the first Text update or Text path change. After that it holds exactly what
    ''' Text shows in value mode, so LostFocus can restore it without formatting again.
    ''' </summary>
    Private m_LastTextValue As String
    ''' <summary>
    ''' False until the first good Text value, and False again after any bad, null, unsupported or
    ''' unformattable update. LostFocus uses it to choose between m_LastTextValue and the
    ''' bad-quality text.
    ''' </summary>
    Private m_LastTextQuality As Boolean
    ''' <summary>
    ''' Set on every Text-path update, good or bad, in both display modes. It is read only by
    ''' LostFocus in time-stamp mode.
    ''' </summary>
    Private m_LastTextTimeStamp As DateTime
    ''' <summary>
    ''' Set only by GotFocus and LostFocus. It is read before every Text write.
    ''' </summary>
    Private m_HasFocus As Boolean = False
    ''' <summary>
    ''' Slot V01 of the background priority chain, checked before V02 to V05. Its True colour has
    ''' the highest priority, and the shared False colour applies only when the whole chain is
    ''' False.
    ''' </summary>
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' The colour fields hold a boxed Color. Every getter and every use casts back with CType, so
    ''' only Color values may be stored here.
    ''' </summary>
    Private m_BackColorTrue As Object = Color.Lime
    ''' <summary>
    ''' The one False colour for the whole background chain. The V02 to V05 slots have only a True
    ''' colour.
    ''' </summary>
    Private m_BackColorFalse As Object = Color.Red
    ''' <summary>
    ''' Shown whenever any configured slot the chain walk reaches is bad. Every background path
    ''' setter also applies it at once at runtime.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = Color.Yellow
    ''' <summary>
    ''' Compared with FullTagPath in SetFinalValues. An empty path leaves Enabled under the form's
    ''' own control.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' Applied on bad quality, on a null or unsupported value, in the catch, and by the path
    ''' setter.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' When True, a non-zero value enables the box. When False, the mapping is reversed.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True
    ''' <summary>
    ''' Slot V01 of the foreground chain. Its state is cached in its own fields, apart from the
    ''' background chain, even when both chains use the same path.
    ''' </summary>
    Private m_ForeColorTagPath As String = ""
    ''' <summary>
    ''' Foreground True colour of slot V01.
    ''' </summary>
    Private m_ForeColorTrue As Object = Color.DarkGreen
    ''' <summary>
    ''' The one False colour for the whole foreground chain.
    ''' </summary>
    Private m_ForeColorFalse As Object = Color.DarkRed
    ''' <summary>
    ''' Foreground colour whenever the chain walk reaches a bad slot, and the colour set at once by
    ''' every foreground path setter.
    ''' </summary>
    Private m_ForeColorBadQualityColor As Object = Color.Gray
    ''' <summary>
    ''' Once set, every update writes Left directly, so a position chosen in the designer holds only
    ''' until the first update.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    ''' <summary>
    ''' Used for bad quality, for a failed conversion to Integer, and by the path setter.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' A Double, so fractional scaling is possible. The fraction is dropped by Int before the
    ''' offset is added.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    ''' <summary>
    ''' An Integer, so the offset itself never adds a fraction.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0
    ''' <summary>
    ''' The Top counterpart of Location_X. The same formula and fallbacks apply.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    ''' <summary>
    ''' Top used for bad quality and failed conversions.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Gain for Top, applied before Int.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1
    ''' <summary>
    ''' Integer offset for Top, added after Int.
    ''' </summary>
    Private m_Location_Y_Offset As Integer = 0
    ''' <summary>
    ''' Width counterpart. The same Int(gain * value) + offset rule applies.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' Width used for bad quality, for a failed conversion and by the path setter.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    ''' <summary>
    ''' Gain for Width.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1
    ''' <summary>
    ''' Offset for Width.
    ''' </summary>
    Private m_Size_Width_Offset As Integer = 0
    ''' <summary>
    ''' Height counterpart. The same rule applies, subject to the TextBox's own limits on Height.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    ''' <summary>
    ''' Height used for bad quality, for a failed conversion and by the path setter.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 16
    ''' <summary>
    ''' Gain for Height.
    ''' </summary>
    Private m_Size_Height_Gain As Double = 1
    ''' <summary>
    ''' Offset for Height.
    ''' </summary>
    Private m_Size_Height_Offset As Integer = 0
    ''' <summary>
    ''' Drives the Tag property with a string. It has its own formats and no gain or offset.
    ''' </summary>
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' Stored in Tag for bad quality, for a failed format and by the path setter.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    ''' <summary>
    ''' Format for Double and Single values in Tag.
    ''' </summary>
    Private m_TagFormatFloat As String = "0.000"
    ''' <summary>
    ''' Format for the eight integer types in Tag. It applies whatever the Text gain and offset.
    ''' </summary>
    Private m_TagFormatInteger As String = "0"
    ''' <summary>
    ''' Stored in Tag for a True value.
    ''' </summary>
    Private m_TagFormatBooleanTrue As String = "True"
    ''' <summary>
    ''' Stored in Tag for a False value.
    ''' </summary>
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' When True, Tag receives the update's time stamp text in place of the value.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    ''' <summary>
    ''' Date format for Tag's time stamp mode.
    ''' </summary>
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    ''' <summary>
    ''' Drives Visible. An empty path leaves Visible under the form's control.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    ''' <summary>
    ''' Visible state for bad quality, for an unsupported type and by the path setter.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' When True, a non-zero value shows the box. When False, zero shows it.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True
    ''' <summary>
    ''' Slot V02 of the background chain. It is reached only when V01 is unconfigured or good and
    ''' False.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    ''' <summary>
    ''' Background colour when V02 is the first True slot in the walk.
    ''' </summary>
    Private m_BackColorV02True As Object = Color.Lime
    ''' <summary>
    ''' Slot V03, reached only when V01 and V02 are unconfigured or good and False.
    ''' </summary>
    Private m_BackColorV03TagPath As String = ""
    ''' <summary>
    ''' Background colour when V03 is the first True slot.
    ''' </summary>
    Private m_BackColorV03True As Object = Color.Lime
    ''' <summary>
    ''' Slot V04 of the background chain.
    ''' </summary>
    Private m_BackColorV04TagPath As String = ""
    ''' <summary>
    ''' Background colour when V04 is the first True slot.
    ''' </summary>
    Private m_BackColorV04True As Object = Color.Lime
    ''' <summary>
    ''' Slot V05, the lowest background priority.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""
    ''' <summary>
    ''' Background colour when V05 is the first True slot.
    ''' </summary>
    Private m_BackColorV05True As Object = Color.Lime
    ''' <summary>
    ''' Value and quality are cached per slot, so both colours can be worked out again when any
    ''' single slot updates.
    ''' </summary>
    Private m_BackgroundTagV01Value As Boolean
    ''' <summary>
    ''' Starting False, this field makes V01 count as bad from the moment its path is configured
    ''' until its first good update.
    ''' </summary>
    Private m_BackgroundTagV01Quality As Boolean
    ''' <summary>
    ''' True means the slot's last good value was non-zero or a non-empty string. It is read only
    ''' while the matching quality flag is True.
    ''' </summary>
    Private m_BackgroundTagV02Value As Boolean
    Private m_BackgroundTagV02Quality As Boolean
    Private m_BackgroundTagV03Value As Boolean
    Private m_BackgroundTagV03Quality As Boolean
    Private m_BackgroundTagV04Value As Boolean
    Private m_BackgroundTagV04Quality As Boolean
    Private m_BackgroundTagV05Value As Boolean
    Private m_BackgroundTagV05Quality As Boolean
    ''' <summary>
    ''' Slot V02 of the foreground chain. It is reached only when foreground V01 is unconfigured or
    ''' good and False.
    ''' </summary>
    Private m_ForeColorV02TagPath As String = ""
    ''' <summary>
    ''' Foreground colour when V02 is the first True slot.
    ''' </summary>
    Private m_ForeColorV02True As Object = Color.DarkGreen
    ''' <summary>
    ''' Slot V03 of the foreground chain.
    ''' </summary>
    Private m_ForeColorV03TagPath As String = ""
    ''' <summary>
    ''' Foreground colour when V03 is the first True slot.
    ''' </summary>
    Private m_ForeColorV03True As Object = Color.DarkGreen
    ''' <summary>
    ''' Slot V04 of the foreground chain.
    ''' </summary>
    Private m_ForeColorV04TagPath As String = ""
    ''' <summary>
    ''' Foreground colour when V04 is the first True slot.
    ''' </summary>
    Private m_ForeColorV04True As Object = Color.DarkGreen
    ''' <summary>
    ''' Slot V05, the lowest foreground priority.
    ''' </summary>
    Private m_ForeColorV05TagPath As String = ""
    ''' <summary>
    ''' Foreground colour when V05 is the first True slot.
    ''' </summary>
    Private m_ForeColorV05True As Object = Color.DarkGreen
    ''' <summary>
    ''' Cached foreground state, separate from the background fields, so the two chains resolve
    ''' independently even when they share a path.
    ''' </summary>
    Private m_ForeColorTagV01Value As Boolean
    ''' <summary>
    ''' False from the start and after each foreground V01 path change at runtime, so the slot
    ''' counts as bad until its first good update.
    ''' </summary>
    Private m_ForeColorTagV01Quality As Boolean
    Private m_ForeColorTagV02Value As Boolean
    Private m_ForeColorTagV02Quality As Boolean
    Private m_ForeColorTagV03Value As Boolean
    Private m_ForeColorTagV03Quality As Boolean
    Private m_ForeColorTagV04Value As Boolean
    Private m_ForeColorTagV04Quality As Boolean
    Private m_ForeColorTagV05Value As Boolean
    Private m_ForeColorTagV05Quality As Boolean
    ''' <summary>
    ''' Its parameters match UpdateValues and SetFinalValues. Invoke binds the object array to them
    ''' by position: path, value, quality and time stamp.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
    ''' <summary>
    ''' Created once and reused for every Invoke. Its parameter list must match the object array
    ''' built in SetValues, or Invoke fails to bind.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' This same instance is passed to AddControlGUID on every StartRuntime call, together with
    ''' this control's GUID.
    ''' </summary>
    Private ControlUpdateDelegate As ModuleOPCSystems.DelegateControlUpdateValues = New ModuleOPCSystems.DelegateControlUpdateValues(AddressOf UpdateValues)
    ''' <summary>
    ''' Created in InitializeComponent and disposed in Dispose when disposing is True.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Construction order matters. MyBase.New and the field initialisers come first, then
    ''' InitializeComponent, then Init. The first IsDesignerHosted call, and so the cached
    ''' design-mode answer, happens inside Init.
    ''' </summary>
    Public Sub New()
        ' Field initialisers, including both delegates and every default colour, run right after
        ' this call and before the lines below.
        MyBase.New()
        InitializeComponent()
        ' In Visual Basic a Nothing string compares equal to "", so Init's empty-GUID test passes
        ' for the uninitialised field and a key is always created here.
        Init()
    End Sub
    ''' <summary>
    ''' The registration is removed only if one was made and the control is not in a designer. The
    ''' GUID passed here is the one given to AddControlGUID.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup and unregistration happen only on an explicit Dispose, not when
        ' disposing is False.
        If disposing Then
            If Not (components Is Nothing) Then
                ' Disposes the container from InitializeComponent.
                components.Dispose()
            End If
            ' The registration is removed before the base class releases the window handle. An
            ' update that still arrives later fails in Invoke and is passed to AddRefreshTag by
            ' SetValues.
            If Me.m_InRuntime AndAlso Not IsDesignerHosted() Then
                ' Uses the GUID created once in Init. It never changes, so it matches every
                ' AddControlGUID call.
                ModuleOPCSystems.RemoveControlGUID(m_InstanceGUID)
            End If
        End If
        ' Always called, whether or not disposing is True, so the TextBox's own resources are
        ' released.
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
    ''' <summary>
    ''' The getter always returns True and the setter discards the value. With DefaultValue(True)
    ''' the designer never saves it, while code that assigns it still compiles.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), Description("SyncConnection property always enabled.")> Public Property SyncConnection() As Boolean
        Get
            ' No backing field exists, and nothing else in this class reads the property.
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Every DefaultValue attribute must equal its field initialiser. The designer leaves out a
    ''' property whose value equals the attribute, so a mismatch would load the initialiser in place
    ''' of the saved value.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Text Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property TextOPCSystems_Tag() As String
        Get
            ' Returns the path as stored, which may be empty.
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' Changing the path at runtime shows the bad-quality text at once and stores it as the
            ' last value, so the old tag's value is not shown for the new one. Assigning the same
            ' path, or doing so in a designer, skips this.
            If Value <> m_TextTagPath AndAlso Not IsDesignerHosted() Then
                ' Stored before the focus check, so LostFocus still shows bad-quality text when
                ' the box had focus during the change.
                m_LastTextValue = m_TextBadQualityText
                ' Or evaluates both sides. The condition is False only when the focus option is on
                ' and the box has focus, and that pattern guards every Text write in this class.
                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                    Me.Text = m_TextBadQualityText
                End If
            End If
            ' The path is stored even in the designer, so the designer can save it.
            m_TextTagPath = Value
            ' Re-registers the full list of paths, now including the new one, under the same GUID.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("?????"), Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> Public Property TextOPCSystemsBadQualityText() As String
        Get
            ' Returns the current bad-quality text.
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Only the field changes. The text already shown stays until the next bad update, the
            ' next Text path change, or a LostFocus before any good value.
            m_TextBadQualityText = Value
            ' Every display setter calls StartRuntime, which passes the same GUID and path list
            ' again when any path is set.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("0.000"), Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> Public Property TextOPCSystemsFormatFloat() As String
        Get
            ' Returns the float format.
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            ' New formatting applies from the next update. Text already shown is not formatted
            ' again.
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("0"), Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> Public Property TextOPCSystemsFormatInteger() As String
        Get
            ' Returns the integer format.
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            ' Applied only to integer types with unity scaling, from the next update on.
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("True"), Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            ' Returns the True text.
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Also changes what Enter recognises as True, because KeyDown compares the typed text
            ' with this field.
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("False"), Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            ' Returns the False text.
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            ' Also changes what Enter recognises as False.
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("{0}"), Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> Public Property TextOPCSystemsFormatString() As String
        Get
            ' Returns the string template.
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            ' Stored without checking. A template that String.Format cannot use shows the
            ' bad-quality text on the next string update.
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' In time-stamp mode the time stamp replaces the value in Text, and Enter keeps the type of
    ''' the last value update.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(False), Description("Show Date and Time of value instead of value in Text property")> Public Property TextShowTimeStamp() As Boolean
        Get
            ' Returns the time-stamp mode flag.
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            ' Switching the mode does not redraw Text. The next update, or LostFocus, shows the
            ' new mode.
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> Public Property TextShowTimeStampFormat() As String
        Get
            ' Returns the time-stamp format.
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Used by SetFinalValues and LostFocus. Tag has its own time-stamp format.
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The same gain and offset are inverted on Enter. A gain of 0 shows every value as the offset
    ''' and blocks Enter writes for numeric types.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0), Description("Gain Multiplied to TextOPCSystems_Tag for final value.  Value = (Gain * Value) + Offset")> Public Property TextOPCSystemsGain() As Double
        Get
            ' Returns the Text gain.
            Return m_TextGain
        End Get
        Set(ByVal Value As Double)
            ' Existing Text keeps its old scaling until the next update. Enter and the range check
            ' use the new gain at once.
            m_TextGain = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0.0), Description("Offset Added to TextOPCSystems_Tag for final value.  Value = (Gain * Value) + Offset")> Public Property TextOPCSystemsOffset() As Double
        Get
            ' Returns the Text offset.
            Return m_TextOffset
        End Get
        Set(ByVal Value As Double)
            ' Same timing as the gain: the display changes on the next update, the write path at
            ' once.
            m_TextOffset = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(True), Description("Disable Text Update when Control has Focus")> Public Property TextOPCSystemsDisableUpdateWithFocus() As Boolean
        Get
            ' Returns the focus option.
            Return m_TextDisableUpdateWithFocus
        End Get
        Set(ByVal Value As Boolean)
            ' Turning it off lets the next update overwrite text the operator is typing.
            m_TextDisableUpdateWithFocus = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The send-related setters do not call StartRuntime, because they change only input handling,
    ''' not what is registered or shown.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), Description("Send Value when Enter Key Pressed")> Public Property TextOPCSystemsSendValueOnEnter() As Boolean
        Get
            ' Returns the send-on-Enter flag.
            Return m_TextSendValueOnEnter
        End Get
        Set(ByVal Value As Boolean)
            ' Read only in KeyDown.
            m_TextSendValueOnEnter = Value
        End Set
    End Property
    ''' <summary>
    ''' The limits are not checked against each other. If Low is above High, every value fails and
    ''' two messages appear.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(False), Description("Limit data entry to High and Low Range")> Public Property TextOPCSystemsSendValueRangeEnable() As Boolean
        Get
            ' Returns the range flag.
            Return m_TextSendValueRangeEnable
        End Get
        Set(ByVal Value As Boolean)
            ' Read in both KeyDown and Click before WriteTags.
            m_TextSendValueRangeEnable = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(100.0), Description("Limit data entry to High Range when TextOPCSystemsSendValueRangeEnable is enabled")> Public Property TextOPCSystemsSendValueRangeHigh() As Double
        Get
            ' Returns the high limit.
            Return m_TextSendValueRangeHigh
        End Get
        Set(ByVal Value As Double)
            ' A limit in displayed units, compared after gain and offset are applied to the
            ' converted value.
            m_TextSendValueRangeHigh = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0.0), Description("Limit data entry to Low Range when TextOPCSystemsSendValueRangeEnable is enabled")> Public Property TextOPCSystemsSendValueRangeLow() As Double
        Get
            ' Returns the low limit.
            Return m_TextSendValueRangeLow
        End Get
        Set(ByVal Value As Double)
            ' Same units as the high limit.
            m_TextSendValueRangeLow = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(False), Description("Send Value with Keypad or Keyboard Entry, Keypad or Keyboard is displayed on click event")> Public Property TextOPCSystemsSendValueWithKeyboardOnClick() As Boolean
        Get
            ' Returns the click-dialog flag.
            Return m_TextSendValueWithKeyboardOnClick
        End Get
        Set(ByVal Value As Boolean)
            ' Read only in Click. Enter writing is controlled separately.
            m_TextSendValueWithKeyboardOnClick = Value
        End Set
    End Property
    <Category("OPC Systems"), Description("Keypad or Keyboard type to use when TextSendValueWithKeyboardOnClick is enabled")> Public Property TextOPCSystemsSendValueWithKeyboardType() As KeyPadTypes
        Get
            ' Returns the keypad type.
            Return m_TextSendKeyPadType
        End Get
        Set(ByVal Value As KeyPadTypes)
            ' Only a member with a Case in Click opens a dialog. Any other value makes Click do
            ' nothing.
            m_TextSendKeyPadType = Value
        End Set
    End Property
    ''' <summary>
    ''' The designer saves the keypad type only when it differs from KeyPadEntryFloat. This must
    ''' follow the field initialiser if that default changes.
    ''' </summary>
    Public Function ShouldSerializeTextOPCSystemsSendValueWithKeyboardType() As Boolean
        ' Compares enum values, so a cast integer 0 also counts as the default.
        Return m_TextSendKeyPadType <> KeyPadTypes.KeyPadEntryFloat
    End Function
    <Category("OPC Systems"), DefaultValue(False), Description("Enable Operator Event")> Public Property TextSendValueOperatorEvent() As Boolean
        Get
            ' Returns the operator-event flag.
            Return m_TextSendValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            ' Chooses between the two WriteTags overloads in KeyDown and Click.
            m_TextSendValueOperatorEvent = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("Description for Operator Event")> Public Property TextSendValueOperatorEventDescription() As String
        Get
            ' Returns the operator-event description.
            Return m_TextSendValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            ' Sent as is, even when empty.
            m_TextSendValueOperatorEventDescription = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Priority for Operator Event")> Public Property TextSendValueOperatorEventPriority() As Integer
        Get
            ' Returns the operator-event priority.
            Return m_TextSendValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            ' Sent as is. No range is applied here.
            m_TextSendValueOperatorEventPriority = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("Operator Events"), Description("Group Name for Operator Event")> Public Property TextSendValueOperatorEventGroup() As String
        Get
            ' Returns the operator-event group name.
            Return m_TextSendValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            ' Sent as is.
            m_TextSendValueOperatorEventGroup = Value
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property BackColorOPCSystems_Tag() As String
        Get
            ' Returns the V01 background path.
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Clearing the V01 quality makes the priority chain show the bad-quality colour until
            ' the new tag reports. The other slots keep their cached state.
            If Value <> m_BackColorTagPath AndAlso Not IsDesignerHosted() Then
                ' Unboxes the stored colour. A non-Color object in this field would throw
                ' InvalidCastException here.
                Me.BackColor = CType(m_BackColorBadQualityColor, System.Drawing.Color)
                ' Only V01's cached value is kept. It is read again once V01 reports good quality.
                m_BackgroundTagV01Quality = False
            End If
            ' Stored even in the designer, so the designer can save it.
            m_BackColorTagPath = Value
            ' Re-registers so the new path starts receiving updates.
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The colour properties carry no DefaultValue, so these methods decide whether the designer
    ''' saves them. Each compares against its field initialiser and must change with it.
    ''' Color.Equals also compares named-colour state, so a colour with Lime's ARGB built through
    ''' FromArgb counts as different and is saved.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        ' Calls Equals on the boxed field, so Color.Equals does the comparison.
        Return Not m_BackColorTrue.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag value is True")> Public Property BackColorOPCSystemsTrue() As Color
        Get
            ' Unboxes the stored colour for the property grid and the designer.
            Return CType(m_BackColorTrue, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The Color is boxed into the Object field.
            m_BackColorTrue = Value
            ' The chain does not recalculate now. The new colour appears on the next background
            ' update that resolves to V01 True.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        ' Decides whether the designer saves the shared False colour.
        Return Not m_BackColorFalse.Equals(Color.Red)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag value is False")> Public Property BackColorOPCSystemsFalse() As Color
        Get
            ' Unboxes the False colour.
            Return CType(m_BackColorFalse, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Takes effect the next time the whole chain resolves to False.
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        ' Decides whether the designer saves the background bad-quality colour.
        Return Not m_BackColorBadQualityColor.Equals(Color.Yellow)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> Public Property BackColorOPCSystemsBadQualityColor() As Color
        Get
            ' Unboxes the bad-quality colour.
            Return CType(m_BackColorBadQualityColor, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Also read at once by each background path setter, so a path change right after this
            ' assignment shows the new colour.
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Enabled Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property EnabledOPCSystems_Tag() As String
        Get
            ' Returns the Enabled path.
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' The control takes the bad-quality Enabled state until the new tag reports, so it is
            ' not left in the state set by the old tag.
            If Value <> m_EnabledTagPath AndAlso Not IsDesignerHosted() Then
                ' Applied only at runtime, and only when the path actually changes.
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
            ' Stored whether or not the path changed.
            m_EnabledTagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(True), Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            ' Returns the bad-quality Enabled state.
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Applies from the next bad update or the next Enabled path change.
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(True), Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable TextBox when EnabledOPCSystems_Tag is False.")> Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            ' Returns the Enabled mapping flag.
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' The current Enabled state stays until the next update applies the new mapping.
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property ForeColorOPCSystems_Tag() As String
        Get
            ' Returns the V01 foreground path.
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorTagPath AndAlso Not IsDesignerHosted() Then
                ' Sets the foreground bad-quality colour at once, whatever state the other
                ' foreground slots are in.
                Me.ForeColor = CType(m_ForeColorBadQualityColor, System.Drawing.Color)
                ' As for the background, only this slot's quality is reset. A stale True in
                ' another slot cannot hide the change.
                m_ForeColorTagV01Quality = False
            End If
            ' Stored whether or not the path changed.
            m_ForeColorTagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V01 foreground True colour.
        Return Not m_ForeColorTrue.Equals(Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorOPCSystems_Tag value is True")> Public Property ForeColorOPCSystemsTrue() As Color
        Get
            ' Unboxes the V01 foreground True colour.
            Return CType(m_ForeColorTrue, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_ForeColorTrue = Value
            ' Visible from the next foreground update that resolves to V01 True.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        ' Decides whether the designer saves the foreground False colour.
        Return Not m_ForeColorFalse.Equals(Color.DarkRed)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorOPCSystems_Tag value is False")> Public Property ForeColorOPCSystemsFalse() As Color
        Get
            ' Unboxes the foreground False colour.
            Return CType(m_ForeColorFalse, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Takes effect the next time the foreground chain resolves to False.
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        ' Decides whether the designer saves the foreground bad-quality colour.
        Return Not m_ForeColorBadQualityColor.Equals(Color.Gray)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> Public Property ForeColorOPCSystemsBadQualityColor() As Color
        Get
            ' Unboxes the foreground bad-quality colour.
            Return CType(m_ForeColorBadQualityColor, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Also used at once by each foreground path setter.
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property BackColorV02OPCSystems_Tag() As String
        Get
            ' Returns the V02 background path.
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' The whole background is set to the bad-quality colour at once. SetFinalValues works
            ' out the real colour again on the next update of any background slot.
            If Value <> m_BackColorV02TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the bad-quality colour at once, even while V01 is good and True. The next
                ' background update then resolves the chain again and may show V01's colour.
                Me.BackColor = CType(m_BackColorBadQualityColor, System.Drawing.Color)
                ' Only this slot is marked bad. It keeps the chain at the bad colour only while
                ' V01 is unconfigured or good and False.
                m_BackgroundTagV02Quality = False
            End If
            ' Stored whether or not the path changed.
            m_BackColorV02TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V02 background colour.
        Return Not m_BackColorV02True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV02OPCSystemsTrue() As Color
        Get
            ' Unboxes the V02 colour.
            Return CType(m_BackColorV02True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_BackColorV02True = Value
            ' Seen on the next background update that resolves to V02.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property BackColorV03OPCSystems_Tag() As String
        Get
            ' Returns the V03 background path.
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV03TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the background bad-quality colour at once, as the V02 setter does.
                Me.BackColor = CType(m_BackColorBadQualityColor, System.Drawing.Color)
                ' A True in V01 or V02 still wins once the chain is resolved again, because the
                ' walk stops before V03.
                m_BackgroundTagV03Quality = False
            End If
            ' Stored whether or not the path changed.
            m_BackColorV03TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V03 background colour.
        Return Not m_BackColorV03True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV03OPCSystemsTrue() As Color
        Get
            ' Unboxes the V03 colour.
            Return CType(m_BackColorV03True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_BackColorV03True = Value
            ' Seen on the next background update that resolves to V03.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property BackColorV04OPCSystems_Tag() As String
        Get
            ' Returns the V04 background path.
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV04TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the background bad-quality colour at once.
                Me.BackColor = CType(m_BackColorBadQualityColor, System.Drawing.Color)
                ' Matters only while V01 to V03 are each unconfigured or good and False.
                m_BackgroundTagV04Quality = False
            End If
            ' Stored whether or not the path changed.
            m_BackColorV04TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V04 background colour.
        Return Not m_BackColorV04True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV04OPCSystemsTrue() As Color
        Get
            ' Unboxes the V04 colour.
            Return CType(m_BackColorV04True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_BackColorV04True = Value
            ' Seen on the next background update that resolves to V04.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property BackColorV05OPCSystems_Tag() As String
        Get
            ' Returns the V05 background path.
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV05TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the background bad-quality colour at once.
                Me.BackColor = CType(m_BackColorBadQualityColor, System.Drawing.Color)
                ' As the lowest slot, its bad state shows only while all four higher slots are
                ' unconfigured or good and False.
                m_BackgroundTagV05Quality = False
            End If
            ' Stored whether or not the path changed.
            m_BackColorV05TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V05 background colour.
        Return Not m_BackColorV05True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV05OPCSystemsTrue() As Color
        Get
            ' Unboxes the V05 colour.
            Return CType(m_BackColorV05True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_BackColorV05True = Value
            ' Seen on the next background update that resolves to V05.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            ' Returns the V02 foreground path.
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV02TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the foreground bad-quality colour at once. The next foreground update
                ' resolves the chain again, and V01 True then wins.
                Me.ForeColor = CType(m_ForeColorBadQualityColor, System.Drawing.Color)
                ' Marks only foreground V02 as bad until its tag reports good quality.
                m_ForeColorTagV02Quality = False
            End If
            ' Stored whether or not the path changed.
            m_ForeColorV02TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V02 foreground colour.
        Return Not m_ForeColorV02True.Equals(Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property ForeColorV02OPCSystemsTrue() As Color
        Get
            ' Unboxes the V02 foreground colour.
            Return CType(m_ForeColorV02True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_ForeColorV02True = Value
            ' Seen on the next foreground update that resolves to V02.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            ' Returns the V03 foreground path.
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV03TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the foreground bad-quality colour at once.
                Me.ForeColor = CType(m_ForeColorBadQualityColor, System.Drawing.Color)
                ' Its bad state is reached only when foreground V01 and V02 are unconfigured or
                ' good and False.
                m_ForeColorTagV03Quality = False
            End If
            ' Stored whether or not the path changed.
            m_ForeColorV03TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V03 foreground colour.
        Return Not m_ForeColorV03True.Equals(Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property ForeColorV03OPCSystemsTrue() As Color
        Get
            ' Unboxes the V03 foreground colour.
            Return CType(m_ForeColorV03True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_ForeColorV03True = Value
            ' Seen on the next foreground update that resolves to V03.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            ' Returns the V04 foreground path.
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV04TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the foreground bad-quality colour at once.
                Me.ForeColor = CType(m_ForeColorBadQualityColor, System.Drawing.Color)
                ' Matters only when foreground V01 to V03 are unconfigured or good and False.
                m_ForeColorTagV04Quality = False
            End If
            ' Stored whether or not the path changed.
            m_ForeColorV04TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V04 foreground colour.
        Return Not m_ForeColorV04True.Equals(Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property ForeColorV04OPCSystemsTrue() As Color
        Get
            ' Unboxes the V04 foreground colour.
            Return CType(m_ForeColorV04True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_ForeColorV04True = Value
            ' Seen on the next foreground update that resolves to V04.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            ' Returns the V05 foreground path.
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV05TagPath AndAlso Not IsDesignerHosted() Then
                ' Shows the foreground bad-quality colour at once.
                Me.ForeColor = CType(m_ForeColorBadQualityColor, System.Drawing.Color)
                ' As the lowest foreground slot, it is read only after all four higher slots are
                ' passed.
                m_ForeColorTagV05Quality = False
            End If
            ' Stored whether or not the path changed.
            m_ForeColorV05TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        ' Decides whether the designer saves the V05 foreground colour.
        Return Not m_ForeColorV05True.Equals(Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property ForeColorV05OPCSystemsTrue() As Color
        Get
            ' Unboxes the V05 foreground colour.
            Return CType(m_ForeColorV05True, System.Drawing.Color)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the Object field.
            m_ForeColorV05True = Value
            ' Seen on the next foreground update that resolves to V05.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Location.X Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Location_X_OPCSystems_Tag() As String
        Get
            ' Returns the X path.
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' The control moves to the bad-quality position until the new tag reports.
            If Value <> m_Location_X_TagPath AndAlso Not IsDesignerHosted() Then
                ' Writes Left directly, which overrides any anchoring or docking placement until
                ' the next update.
                Me.Left = m_Location_X_BadQualityPosition
            End If
            ' Stored whether or not the path changed.
            m_Location_X_TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            ' Returns the bad-quality X position.
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next bad update or failed conversion. The current Left is not
            ' moved.
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Int is applied to gain * value before the integer offset, so fractions come only from the
    ''' gain product. Example: 3 with gain 0.5 and offset 0 gives 1.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0), Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> Public Property Location_X_OPCSystemsGain() As Double
        Get
            ' Returns the X gain.
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' Applies from the next X update.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            ' Returns the X offset.
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Example: a value of 12 with gain 10 and offset 5 places Left at 125.
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Location.Y Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Location_Y_OPCSystems_Tag() As String
        Get
            ' Returns the Y path.
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_Y_TagPath AndAlso Not IsDesignerHosted() Then
                ' Writes Top directly, like the X setter does with Left.
                Me.Top = m_Location_Y_BadQualityPosition
            End If
            ' Stored whether or not the path changed.
            m_Location_Y_TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            ' Returns the bad-quality Y position.
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next bad update or failed conversion.
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(1.0), Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> Public Property Location_Y_OPCSystemsGain() As Double
        Get
            ' Returns the Y gain.
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            ' A negative gain is allowed. Example: 10 with gain -1 and offset 200 gives Top 190.
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            ' Returns the Y offset.
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next Y update.
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Size Width Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Size_Width_OPCSystems_Tag() As String
        Get
            ' Returns the Width path.
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            ' The width drops to the bad-quality width until the new tag reports.
            If Value <> m_Size_Width_TagPath AndAlso Not IsDesignerHosted() Then
                ' Writes Width directly. The TextBox may still limit the value it keeps.
                Me.Width = m_Size_Width_BadQualityWidth
            End If
            ' Stored whether or not the path changed.
            m_Size_Width_TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(100), Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            ' Returns the bad-quality width.
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next bad update or failed conversion.
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(1.0), Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> Public Property Size_Width_OPCSystemsGain() As Double
        Get
            ' Returns the width gain.
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            ' Example: a percentage of 75 with gain 2 and offset 20 gives Width 170.
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            ' Returns the width offset.
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next Width update.
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Size Height Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Size_Height_OPCSystems_Tag() As String
        Get
            ' Returns the Height path.
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Height_TagPath AndAlso Not IsDesignerHosted() Then
                ' Writes Height directly. For a single-line box the TextBox may keep its own
                ' height.
                Me.Height = m_Size_Height_BadQualityHeight
            End If
            ' Stored whether or not the path changed.
            m_Size_Height_TagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(16), Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            ' Returns the bad-quality height.
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next bad update or failed conversion.
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(1.0), Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> Public Property Size_Height_OPCSystemsGain() As Double
        Get
            ' Returns the height gain.
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            ' Applies from the next Height update.
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(0), Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            ' Returns the height offset.
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applies from the next Height update.
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Tag Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property TagOPCSystems_Tag() As String
        Get
            ' Returns the Tag path.
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            ' Tag takes the bad-quality text until the new tag reports.
            If Value <> m_TagTagPath AndAlso Not IsDesignerHosted() Then
                ' Tag receives a string here, the same as in every other write to Tag in this
                ' class.
                Me.Tag = m_TagBadQualityText
            End If
            ' Stored whether or not the path changed.
            m_TagTagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("?????"), Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> Public Property TagOPCSystemsBadQualityText() As String
        Get
            ' Returns the Tag bad-quality text.
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Applies from the next bad update or the next Tag path change.
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("0.000"), Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> Public Property TagOPCSystemsFormatFloat() As String
        Get
            ' Returns the Tag float format.
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Applies from the next Tag update.
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("0"), Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> Public Property TagOPCSystemsFormatInteger() As String
        Get
            ' Returns the Tag integer format.
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            ' Used for every integer type, whatever the Text gain and offset.
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("True"), Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            ' Returns the Tag True text.
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Applies from the next Boolean update on the Tag path.
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("False"), Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            ' Returns the Tag False text.
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            ' Applies from the next Boolean update on the Tag path.
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(False), Description("Show Date and Time of value instead of value in Tag property")> Public Property TagShowTimeStamp() As Boolean
        Get
            ' Returns the Tag time-stamp flag.
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            ' Independent of TextShowTimeStamp, so Text can show the value while Tag holds its
            ' time stamp.
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> Public Property TagShowTimeStampFormat() As String
        Get
            ' Returns the Tag time-stamp format.
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Applies from the next Tag update.
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(""), Description("OPC Systems Tag and Parameter for Visible Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property VisibleOPCSystems_Tag() As String
        Get
            ' Returns the Visible path.
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            ' Visible takes the bad-quality state until the new tag reports. Setting the path at
            ' runtime can therefore show or hide the control at once.
            If Value <> m_VisibleTagPath AndAlso Not IsDesignerHosted() Then
                ' Applied only when the path actually changes at runtime.
                Me.Visible = m_VisibleBadQualityVisible
            End If
            ' Stored whether or not the path changed.
            m_VisibleTagPath = Value
            ' Re-registers the path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(True), Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            ' Returns the bad-quality Visible state.
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Applies from the next bad update or the next Visible path change.
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), DefaultValue(True), Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show TextBox when VisibleOPCSystems_Tag is False.")> Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            ' Returns the Visible mapping flag.
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' The current visibility stays until the next update applies the new mapping.
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' m_InstanceGUID is always empty at this point, so every instance gets a new key. All tag
    ''' paths are still empty too, so StartRuntime registers nothing until a path setter runs.
    ''' </summary>
    Private Sub Init()
        'Check to see if the GUID is blank and generate a new unique instance GUID if so.
        If m_InstanceGUID = "" Then
            ' Runs once per instance. Keeping the key stable matters because Dispose passes it to
            ' RemoveControlGUID.
            CreateNewGUID()
        End If
        ' Also makes the first IsDesignerHosted call, which caches the design-mode answer while
        ' the constructor is still running.
        StartRuntime()
    End Sub
    ''' <summary>
    ''' StartRuntime runs from the constructor and from every setter that changes what is shown.
    ''' Each time it passes the full current path list and the same GUID to AddControlGUID. It does
    ''' nothing in the designer or before the GUID exists, and it registers nothing while every path
    ''' is empty.
    ''' </summary>
    Private Sub StartRuntime()
        ' In the designer nothing is registered. Every path setter still stores its value, so the
        ' designer can save it.
        If IsDesignerHosted() Then
            Exit Sub
        End If
        ' Guards calls made before Init has created the key.
        If m_InstanceGUID = "" Then
            Exit Sub
        End If
        ' Rebuilt on every call, so the list always reflects the current set of paths.
        Dim TagPathList() As String
        TagPathList = ListOfTagPaths()
        ' With all paths empty AddControlGUID is not called. Anything registered earlier under
        ' this GUID stays as it was, and m_InRuntime keeps its value.
        If TagPathList.GetLength(0) > 0 Then
            ' Passes the same delegate instance each time, so updates for any path in the list
            ' reach UpdateValues on this control.
            ModuleOPCSystems.AddControlGUID(TagPathList, m_InstanceGUID, ControlUpdateDelegate)
            ' m_InRuntime lets UpdateValues accept updates and tells Dispose there is a
            ' registration to remove. Nothing in this class sets it back to False.
            m_InRuntime = True
        End If
    End Sub
    ''' <summary>
    ''' Set only after a successful LicenseManager read. It is never reset.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' The cached answer. It is meaningful only once m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Private m_InDesignMode As Boolean = False
    ''' <summary>
    ''' Every runtime guard in this class goes through this one call.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        '6/28/2005 - Changed function call from "IsInDesignMode" to "IsDesignerHosted" to avoid conflict with Windows Forms designer function IsInDesignMode
        Return Me.IsInDesignMode()
    End Function
    ''' <summary>
    ''' LicenseManager.UsageMode reports Designtime while a designer creates the component. The
    ''' first call happens during construction through Init. The answer is cached after the first
    ''' successful read. If reading throws, True is returned without caching, so the next call tries
    ''' again.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        'This routine tries to determine if the control is hosted in a designer.  It is possible that
        'in the Build and Release compile mode it would not properly determine whether or not it is 
        'running in design mode.
        If m_DesignModeHasBeenChecked Then
            ' After the first successful read, the cached answer is returned even when the control
            ' is used in another context.
            Return m_InDesignMode
        End If
        Try
            ' Reads the current LicenseManager context. The value depends on when it is read, so
            ' the cache keeps the answer from construction time.
            If System.ComponentModel.LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch ex As Exception
            ' Returns before the cache flag is set, so the next call reads LicenseManager again.
            Return True
        End Try
        ' Set only after a successful read, so a thrown exception never caches False.
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function
    ''' <summary>
    ''' Sixteen bytes from the cryptographic generator are formatted as a Guid string. In this class
    ''' the string is used only as the registration key for AddControlGUID and RemoveControlGUID.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim value As Guid
        Dim rng As RNGCryptoServiceProvider
        ' In Visual Basic, buffer(15) declares indexes 0 to 15, which is the sixteen bytes that
        ' the Guid constructor requires.
        Dim buffer(15) As Byte
        rng = New RNGCryptoServiceProvider
        ' Fills every byte of the buffer with random data.
        rng.GetBytes(buffer)
        ' The generator is released as soon as the bytes are read.
        rng.Dispose()
        ' Builds the Guid straight from the random bytes, with no other input.
        value = New Guid(buffer)
        ' ToString uses the default format: 32 hex digits in five hyphen-separated groups, 36
        ' characters in all.
        m_InstanceGUID = value.ToString
    End Sub
    ''' <summary>
    ''' This is the method handed to ModuleOPCSystems through ControlUpdateDelegate. Updates that
    ''' arrive before this instance is registered are ignored.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        ' Updates delivered before StartRuntime has registered anything stop here without touching
        ' the control.
        If Not m_InRuntime Then
            Exit Sub
        End If
        ' All control changes happen in SetFinalValues, reached through SetValues. This method
        ' does no UI work itself.
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        Try
            ' Control.Invoke runs SetFinalValues on the thread that owns the window handle and
            ' blocks the caller until it returns. It throws when the handle has not been created
            ' yet or has already been destroyed. The catch then passes the path to AddRefreshTag,
            ' so the update is not simply dropped.
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As System.Exception
            'Only catches exceptions during a project closing
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through Invoke. It classifies Value once, then goes through the
    ''' property groups in a fixed order: Text, the foreground chain, the background chain, Enabled,
    ''' X, Y, Width, Height, Tag and Visible. A path matched by several groups changes them in that
    ''' order within one call.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        ' UpdateDataType starts at 0, which is DoubleFloat. It means something only while Quality
        ' is still True after the type checks, and every block that switches on it tests Quality
        ' first.
        Dim UpdateDataType As UpdateDataTypes
        ' Only the variable of the detected type is assigned. The rest keep their defaults and are
        ' not read for this update.
        Dim ValueLogical As Boolean
        Dim ValueByte As Byte
        Dim ValueDouble As Double
        Dim ValueShort As Short
        Dim ValueInteger As Integer
        Dim ValueLong As Long
        Dim ValueSByte As SByte
        Dim ValueSingle As Single
        ' Assigned only for a String value, so it is never Nothing when the TextString cases read
        ' it.
        Dim ValueString As String
        Dim ValueUShort As UShort
        Dim ValueUInteger As UInteger
        Dim ValueULong As ULong
        ' Type detection runs once per update and matches the exact runtime type. A null value is
        ' treated as bad quality even when the server reports good quality. So is a boxed Decimal,
        ' DateTime, enum or any other type not listed. Every block below reads only the Value*
        ' variable chosen here.
        If Quality Then
            ' Quality is a by-value parameter, so clearing it here affects only the rest of this
            ' call, not the caller.
            If Value Is Nothing Then
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                ' Double is tested first, followed by the types listed below. Each value matches
                ' at most one test, so the order only decides which test runs first.
                UpdateDataType = UpdateDataTypes.DoubleFloat
                ValueDouble = CType(Value, Double)
            ElseIf Value.GetType Is GetType(Integer) Then
                UpdateDataType = UpdateDataTypes.IntegerNumber
                ValueInteger = CType(Value, Integer)
            ElseIf Value.GetType Is GetType(Boolean) Then
                UpdateDataType = UpdateDataTypes.LogicalDiscrete
                ValueLogical = CType(Value, Boolean)
            ElseIf Value.GetType Is GetType(String) Then
                UpdateDataType = UpdateDataTypes.TextString
                ValueString = CType(Value, String)
            ElseIf Value.GetType Is GetType(Long) Then
                UpdateDataType = UpdateDataTypes.LongInteger
                ValueLong = CType(Value, Long)
            ElseIf Value.GetType Is GetType(ULong) Then
                UpdateDataType = UpdateDataTypes.ULongInteger
                ValueULong = CType(Value, ULong)
            ElseIf Value.GetType Is GetType(UInteger) Then
                UpdateDataType = UpdateDataTypes.UIntegerNumber
                ValueUInteger = CType(Value, UInteger)
            ElseIf Value.GetType Is GetType(Short) Then
                UpdateDataType = UpdateDataTypes.ShortInteger
                ValueShort = CType(Value, Short)
            ElseIf Value.GetType Is GetType(UShort) Then
                UpdateDataType = UpdateDataTypes.UShortInteger
                ValueUShort = CType(Value, UShort)
            ElseIf Value.GetType Is GetType(SByte) Then
                UpdateDataType = UpdateDataTypes.SByteInteger
                ValueSByte = CType(Value, SByte)
            ElseIf Value.GetType Is GetType(Byte) Then
                UpdateDataType = UpdateDataTypes.ByteInteger
                ValueByte = CType(Value, Byte)
            ElseIf Value.GetType Is GetType(Single) Then
                UpdateDataType = UpdateDataTypes.SingleFloat
                ValueSingle = CType(Value, Single)
            Else
                ' Decimal, DateTime, arrays and any other type not listed end here and are handled
                ' as bad quality in every group.
                Quality = False
            End If
        End If
        ' Each block below compares FullTagPath on its own. One tag path can therefore drive Text,
        ' both colours, position, size, Tag, Enabled and Visible from the same update, and every
        ' matching block runs.
        If m_TextTagPath = FullTagPath Then
            ' Stored before the quality check, so LostFocus in time-stamp mode shows the latest
            ' time even for a bad update.
            m_LastTextTimeStamp = TimeStamp
            ' In time-stamp mode the time stamp is shown whatever the quality, and the focus rule
            ' is not applied. m_LastTextValue and m_LastTextDataType keep whatever the last value
            ' update left. An invalid format string raises FormatException, which is swallowed, so
            ' the previous text stays.
            If m_TextShowTimeStamp Then
                Try
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                If Quality Then
                    Try
                        ' UpdateDataType was set by the detection above, and Quality is still True
                        ' here, so it names the actual type of Value.
                        Select Case UpdateDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Stored first, so it records the new type even when the
                                ' formatting just after it throws.
                                m_LastTextDataType = UpdateDataTypes.DoubleFloat
                                ' Double values are always scaled, even with unity gain. Example:
                                ' 12.5 with gain 2 and offset 1 gives 26, shown as "26.000" with
                                ' the default float format.
                                m_LastTextValue = (ValueDouble * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                m_LastTextQuality = True
                                ' Text is replaced unless TextOPCSystemsDisableUpdateWithFocus is
                                ' set and the control has focus. The new value is still kept in
                                ' m_LastTextValue, so LostFocus can show it once the operator
                                ' leaves the box.
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    ' Assigning Text replaces whatever is in the box, including a
                                    ' selection in progress.
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.IntegerNumber
                                ' Recorded so that Enter later converts the typed text with
                                ' Convert.ToInt32.
                                m_LastTextDataType = UpdateDataTypes.IntegerNumber
                                ' With gain 1 and offset 0 an integer keeps the integer format.
                                ' Any other gain or offset moves it to the float format. Example:
                                ' 250 with gain 0.1 and offset 5 gives 30, shown as "30.000".
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: 42 with the default "0" shows "42". No Double
                                    ' conversion is involved.
                                    m_LastTextValue = ValueInteger.ToString(m_TextFormatInteger)
                                Else
                                    m_LastTextValue = (CType(ValueInteger, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.LogicalDiscrete
                                ' Recorded so that Enter matches the True and False texts before
                                ' trying a number.
                                m_LastTextDataType = UpdateDataTypes.LogicalDiscrete
                                ' A Boolean shows the configured True or False text only with
                                ' unity scaling. Otherwise it becomes 1 or 0 and is scaled, so
                                ' True with gain 10 and offset 0 reads "10.000".
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    If ValueLogical Then
                                        ' The configured True text is shown as is, with no
                                        ' formatting applied.
                                        m_LastTextValue = m_TextFormatBooleanTrue
                                    Else
                                        m_LastTextValue = m_TextFormatBooleanFalse
                                    End If
                                Else
                                    Dim ValueDoubleTemp As Double
                                    If ValueLogical Then
                                        ' True counts as 1 and False as 0 before scaling. So False
                                        ' with offset 5 reads "5.000".
                                        ValueDoubleTemp = 1
                                    Else
                                        ValueDoubleTemp = 0
                                    End If
                                    m_LastTextValue = (ValueDoubleTemp * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.TextString
                                ' Recorded so that Enter later writes the raw typed text as a
                                ' String.
                                m_LastTextDataType = UpdateDataTypes.TextString
                                ' String.Format throws FormatException when the format string is
                                ' malformed or names an index other than {0}. The catch below then
                                ' shows the bad-quality text.
                                m_LastTextValue = String.Format(m_TextFormatString, ValueString)
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.LongInteger
                                ' Recorded so that Enter parses with Convert.ToInt64.
                                m_LastTextDataType = UpdateDataTypes.LongInteger
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Unity scaling keeps every digit. Example: 9007199254740993
                                    ' shows exactly.
                                    m_LastTextValue = ValueLong.ToString(m_TextFormatInteger)
                                Else
                                    ' The value passes through Double here, so very large values
                                    ' can lose their last digits before scaling.
                                    m_LastTextValue = (CType(ValueLong, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.ULongInteger
                                ' Recorded so that Enter parses with Convert.ToUInt64, which
                                ' rejects negative entries.
                                m_LastTextDataType = UpdateDataTypes.ULongInteger
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: 18446744073709551615 shows in full with unity
                                    ' scaling.
                                    m_LastTextValue = ValueULong.ToString(m_TextFormatInteger)
                                Else
                                    ' Through Double, that same maximum becomes about
                                    ' 1.8446744073709552E+19 before scaling.
                                    m_LastTextValue = (CType(ValueULong, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.UIntegerNumber
                                ' Recorded so that Enter parses with Convert.ToUInt32.
                                m_LastTextDataType = UpdateDataTypes.UIntegerNumber
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: 4294967295 shows "4294967295" with the default
                                    ' integer format.
                                    m_LastTextValue = ValueUInteger.ToString(m_TextFormatInteger)
                                Else
                                    ' Double holds every UInteger exactly, so only gain and offset
                                    ' change the result.
                                    m_LastTextValue = (CType(ValueUInteger, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.ShortInteger
                                ' Recorded so that Enter parses with Convert.ToInt16.
                                m_LastTextDataType = UpdateDataTypes.ShortInteger
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: -32768 shows "-32768".
                                    m_LastTextValue = ValueShort.ToString(m_TextFormatInteger)
                                Else
                                    ' Example: -100 with gain 0.5 and offset 0 shows "-50.000".
                                    m_LastTextValue = (CType(ValueShort, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.UShortInteger
                                ' Recorded so that Enter parses with Convert.ToUInt16.
                                m_LastTextDataType = UpdateDataTypes.UShortInteger
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: 65535 shows "65535".
                                    m_LastTextValue = ValueUShort.ToString(m_TextFormatInteger)
                                Else
                                    ' Example: 1000 with gain 0.01 and offset 0 shows "10.000".
                                    m_LastTextValue = (CType(ValueUShort, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.SByteInteger
                                ' Recorded so that Enter parses with Convert.ToSByte.
                                m_LastTextDataType = UpdateDataTypes.SByteInteger
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: -5 shows "-5".
                                    m_LastTextValue = ValueSByte.ToString(m_TextFormatInteger)
                                Else
                                    ' Example: -5 with gain 2 and offset 0 shows "-10.000".
                                    m_LastTextValue = (CType(ValueSByte, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.ByteInteger
                                ' Recorded so that Enter parses with Convert.ToByte.
                                m_LastTextDataType = UpdateDataTypes.ByteInteger
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Example: 255 shows "255".
                                    m_LastTextValue = ValueByte.ToString(m_TextFormatInteger)
                                Else
                                    ' Example: 255 with gain 0.5 and offset 0 shows "127.500".
                                    m_LastTextValue = (CType(ValueByte, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            Case UpdateDataTypes.SingleFloat
                                ' Recorded so that Enter parses with Convert.ToSingle.
                                m_LastTextDataType = UpdateDataTypes.SingleFloat
                                ' With unity scaling the Single is formatted directly, without
                                ' first widening it to Double. Widening turns 0.1 into
                                ' 0.100000001490116, and a format with many decimals would show
                                ' those digits.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    m_LastTextValue = ValueSingle.ToString(m_TextFormatFloat)
                                Else
                                    ' With scaling, the Single is widened to Double, multiplied,
                                    ' and formatted with the float format.
                                    m_LastTextValue = (CType(ValueSingle, Double) * m_TextGain + m_TextOffset).ToString(m_TextFormatFloat)
                                End If
                                m_LastTextQuality = True
                                If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                                    Me.Text = m_LastTextValue
                                End If
                            ' Case Else cannot be reached while Quality is True, because every
                            ' type that keeps Quality True has its own case.
                            Case Else
                                ' Only the quality flag changes here. Text and m_LastTextValue
                                ' keep their previous contents.
                                m_LastTextQuality = False
                        End Select
                    Catch ex As Exception
                        ' Any exception from a format string ends here. m_LastTextDataType has
                        ' already been set to the new type, so Enter still parses by that type
                        ' while the display shows the bad-quality text.
                        m_LastTextQuality = False
                        ' Replaces the cached value as well, so a later LostFocus shows the
                        ' bad-quality text too.
                        m_LastTextValue = m_TextBadQualityText
                        If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                            ' Guarded by the same focus rule as the good-value writes.
                            Me.Text = m_TextBadQualityText
                        End If
                    End Try
                Else
                    ' Bad quality, a null value and an unsupported type all end up here.
                    ' m_LastTextDataType is left as it was, so Enter keeps using the last good
                    ' type.
                    m_LastTextValue = m_TextBadQualityText
                    ' Cleared so that LostFocus chooses the bad-quality text.
                    m_LastTextQuality = False
                    If Not m_TextDisableUpdateWithFocus Or Not m_HasFocus Then
                        ' Guarded by the focus rule. While the operator types, the box keeps their
                        ' text even on bad quality.
                        Me.Text = m_TextBadQualityText
                    End If
                End If
            End If
        End If
        ' ForeColorUpdate only records that one of the five foreground paths matched. The colour
        ' is then worked out again from the cached state of all five slots, not only the slot that
        ' changed.
        Dim ForeColorUpdate As Boolean = False
        ' V01 of the foreground chain. ForeColorUpdate makes the chain resolve again below,
        ' whether this update is good or bad.
        If m_ForeColorTagPath = FullTagPath Then
            ForeColorUpdate = True
            ' This truth rule is shared by the colour, Enabled and Visible blocks. Any non-zero
            ' number and any non-empty string count as True. Zero, 0.0 and "" count as False.
            If Quality Then
                ' Set before the Select, so a good value of any listed type marks the slot good.
                m_ForeColorTagV01Quality = True
                Try
                    ' Picks the one Value* variable that the detection above filled for this
                    ' update.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Any value that is not equal to zero counts as True, and NaN is never
                            ' equal to zero, so a NaN update counts as True.
                            If ValueDouble <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            ' Example: -1 and 1 both count as True.
                            If ValueInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' The text is not parsed, so "0" and " " count as True and only ""
                            ' counts as False.
                            If ValueString <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            ' The comparison is numeric, so -0.0 equals zero and counts as False.
                            If ValueSingle <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        ' Not reached while Quality is True, because every detected type has a
                        ' Case above.
                        Case Else
                    End Select
                Catch ex As Exception
                    ' If anything in the Select throws, the slot is marked bad, and the chain then
                    ' treats it like a bad update.
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                ' A null or unsupported value on a good update also lands here, because detection
                ' cleared Quality.
                m_ForeColorTagV01Quality = False
            End If
        End If
        ' V02 to V05 repeat the V01 rule and cache into their own fields. If the same path string
        ' is entered in two slots, one update sets both.
        If m_ForeColorV02TagPath = FullTagPath Then
            ForeColorUpdate = True
            If Quality Then
                ' Set before the Select, as for V01.
                m_ForeColorTagV02Quality = True
                Try
                    ' Same truth rule as V01, written into V02's fields.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        ' Booleans are taken as they are.
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        ' Strings follow the same empty-or-not rule.
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V02 as bad.
                    m_ForeColorTagV02Quality = False
                End Try
            Else
                ' Bad quality on V02 blocks the chain only when V01 is unconfigured or good and
                ' False.
                m_ForeColorTagV02Quality = False
            End If
        End If
        If m_ForeColorV03TagPath = FullTagPath Then
            ForeColorUpdate = True
            If Quality Then
                ' V03 repeats the V01 rule in its own fields.
                m_ForeColorTagV03Quality = True
                Try
                    ' Uses the same detected type as every other group in this call.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V03 as bad.
                    m_ForeColorTagV03Quality = False
                End Try
            Else
                ' Bad V03 matters only when V01 and V02 are unconfigured or good and False.
                m_ForeColorTagV03Quality = False
            End If
        End If
        If m_ForeColorV04TagPath = FullTagPath Then
            ForeColorUpdate = True
            If Quality Then
                ' V04 repeats the V01 rule in its own fields.
                m_ForeColorTagV04Quality = True
                Try
                    ' Uses the same detected type.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V04 as bad.
                    m_ForeColorTagV04Quality = False
                End Try
            Else
                ' Bad V04 is reached only after V01 to V03 are passed.
                m_ForeColorTagV04Quality = False
            End If
        End If
        If m_ForeColorV05TagPath = FullTagPath Then
            ForeColorUpdate = True
            If Quality Then
                ' V05 repeats the V01 rule in its own fields.
                m_ForeColorTagV05Quality = True
                Try
                    ' Uses the same detected type.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V05 as bad.
                    m_ForeColorTagV05Quality = False
                End Try
            Else
                ' Bad V05 shows only when all four higher slots are unconfigured or good and
                ' False.
                m_ForeColorTagV05Quality = False
            End If
        End If
        ' Resolves the foreground colour from all five cached slots. It runs only when this update
        ' matched at least one foreground path.
        If ForeColorUpdate Then
            ' The walk locals are rebuilt from the cached fields each time, so nothing carries
            ' over between calls except those fields.
            Dim ForeColorBadQuality As Boolean = False
            Dim ForeColorTagV01Last, ForeColorTagV02Last, ForeColorTagV03Last, ForeColorTagV04Last, ForeColorTagV05Last As Boolean
            ForeColorTagV01Last = False
            ForeColorTagV02Last = False
            ForeColorTagV03Last = False
            ForeColorTagV04Last = False
            ForeColorTagV05Last = False
            ' An empty path is skipped. It counts neither as True nor as bad, and the walk goes on
            ' to V02.
            If m_ForeColorTagPath <> "" Then
                If m_ForeColorTagV01Quality Then
                    If m_ForeColorTagV01Value Then
                        ForeColorTagV01Last = True
                    End If
                Else
                    ForeColorBadQuality = True
                End If
            End If
            ' Lower slots are read only while every configured higher slot is good and False. The
            ' first True value or the first bad slot ends the walk.
            If (Not ForeColorBadQuality) And (Not ForeColorTagV01Last) Then
                ' Example: V01 good and False with V02 good and True gives V02's colour, and V03
                ' is never read, even when it is bad.
                If m_ForeColorV02TagPath <> "" Then
                    If m_ForeColorTagV02Quality Then
                        If m_ForeColorTagV02Value Then
                            ForeColorTagV02Last = True
                        End If
                    Else
                        ForeColorBadQuality = True
                    End If
                End If
                If (Not ForeColorBadQuality) And (Not ForeColorTagV02Last) Then
                    ' Reached only when V01 and V02 are each unconfigured or good and False.
                    If m_ForeColorV03TagPath <> "" Then
                        If m_ForeColorTagV03Quality Then
                            If m_ForeColorTagV03Value Then
                                ForeColorTagV03Last = True
                            End If
                        Else
                            ForeColorBadQuality = True
                        End If
                    End If
                    If (Not ForeColorBadQuality) And (Not ForeColorTagV03Last) Then
                        ' Reached only when V01 to V03 are each unconfigured or good and False.
                        If m_ForeColorV04TagPath <> "" Then
                            If m_ForeColorTagV04Quality Then
                                If m_ForeColorTagV04Value Then
                                    ForeColorTagV04Last = True
                                End If
                            Else
                                ForeColorBadQuality = True
                            End If
                        End If
                        If (Not ForeColorBadQuality) And (Not ForeColorTagV04Last) Then
                            ' The last step. Reaching it means every configured higher slot is
                            ' good and False.
                            If m_ForeColorV05TagPath <> "" Then
                                If m_ForeColorTagV05Quality Then
                                    If m_ForeColorTagV05Value Then
                                        ForeColorTagV05Last = True
                                    End If
                                Else
                                    ForeColorBadQuality = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' A slot that has not reported since its path was set still has Quality False, from
            ' the field default or the path setter. So the bad-quality colour shows until every
            ' configured slot above the first True one has sent a good value.
            If ForeColorBadQuality Then
                ' Example: V01 bad and V02 good and True gives this colour, because the walk stops
                ' at V01.
                Me.ForeColor = CType(m_ForeColorBadQualityColor, System.Drawing.Color)
            ElseIf ForeColorTagV01Last Then
                ' V01 True always wins, whatever the lower slots hold.
                Me.ForeColor = CType(m_ForeColorTrue, System.Drawing.Color)
            ElseIf ForeColorTagV02Last Then
                Me.ForeColor = CType(m_ForeColorV02True, System.Drawing.Color)
            ElseIf ForeColorTagV03Last Then
                Me.ForeColor = CType(m_ForeColorV03True, System.Drawing.Color)
            ElseIf ForeColorTagV04Last Then
                Me.ForeColor = CType(m_ForeColorV04True, System.Drawing.Color)
            ElseIf ForeColorTagV05Last Then
                Me.ForeColor = CType(m_ForeColorV05True, System.Drawing.Color)
            Else
                ' Reached when every configured slot is good and False. It is also reached when no
                ' foreground path is configured, although the chain never resolves without a
                ' matching path.
                Me.ForeColor = CType(m_ForeColorFalse, System.Drawing.Color)
            End If
        End If
        Dim BackColorUpdate As Boolean = False
        ' V01 of the background chain. It mirrors the foreground logic in separate fields.
        If m_BackColorTagPath = FullTagPath Then
            BackColorUpdate = True
            If Quality Then
                ' Set before the Select, as in the foreground chain.
                m_BackgroundTagV01Quality = True
                Try
                    ' Same truth rule as the foreground chain: non-zero or non-empty counts as
                    ' True.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        ' Example: the string "OFF" counts as True here, because only emptiness is
                        ' tested.
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks V01 bad, which outranks every lower slot.
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                ' Bad quality on this slot is recorded here. The chain below then decides whether
                ' it outranks a higher True slot.
                m_BackgroundTagV01Quality = False
            End If
        End If
        ' V02 of the background chain.
        If m_BackColorV02TagPath = FullTagPath Then
            BackColorUpdate = True
            If Quality Then
                ' Set before the Select.
                m_BackgroundTagV02Quality = True
                Try
                    ' Same truth rule, written into V02's fields.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V02 as bad.
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                ' Bad V02 blocks the chain only when V01 is unconfigured or good and False.
                m_BackgroundTagV02Quality = False
            End If
        End If
        ' V03 of the background chain.
        If m_BackColorV03TagPath = FullTagPath Then
            BackColorUpdate = True
            If Quality Then
                ' Set before the Select.
                m_BackgroundTagV03Quality = True
                Try
                    ' Same truth rule, written into V03's fields.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V03 as bad.
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                ' Bad V03 is reached only after V01 and V02 are passed.
                m_BackgroundTagV03Quality = False
            End If
        End If
        ' V04 of the background chain.
        If m_BackColorV04TagPath = FullTagPath Then
            BackColorUpdate = True
            If Quality Then
                ' Set before the Select.
                m_BackgroundTagV04Quality = True
                Try
                    ' Same truth rule, written into V04's fields.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V04 as bad.
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                ' Bad V04 is reached only after V01 to V03 are passed.
                m_BackgroundTagV04Quality = False
            End If
        End If
        ' V05 of the background chain.
        If m_BackColorV05TagPath = FullTagPath Then
            BackColorUpdate = True
            If Quality Then
                ' Set before the Select.
                m_BackgroundTagV05Quality = True
                Try
                    ' Same truth rule, written into V05's fields.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure marks only V05 as bad.
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                ' Same handling as the other slots. Because it is the lowest slot, its quality
                ' matters only when every higher configured slot is good and False.
                m_BackgroundTagV05Quality = False
            End If
        End If
        ' Resolves the background colour from all five cached slots. It runs only when this update
        ' matched a background path.
        If BackColorUpdate Then
            ' Rebuilt each call from the cached fields.
            Dim BackColorBadQuality As Boolean = False
            Dim BackColorTagV01Last, BackColorTagV02Last, BackColorTagV03Last, BackColorTagV04Last, BackColorTagV05Last As Boolean
            BackColorTagV01Last = False
            BackColorTagV02Last = False
            BackColorTagV03Last = False
            BackColorTagV04Last = False
            BackColorTagV05Last = False
            ' An unconfigured V01 is skipped, so the walk starts at the first configured slot.
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality Then
                    If m_BackgroundTagV01Value Then
                        BackColorTagV01Last = True
                    End If
                Else
                    BackColorBadQuality = True
                End If
            End If
            ' Continue only while nothing decisive has been found. A True value or a bad slot ends
            ' the walk.
            If (Not BackColorBadQuality) And (Not BackColorTagV01Last) Then
                ' Example: V01 unconfigured, V02 good and False, V03 good and True gives V03's
                ' colour.
                If m_BackColorV02TagPath <> "" Then
                    If m_BackgroundTagV02Quality Then
                        If m_BackgroundTagV02Value Then
                            BackColorTagV02Last = True
                        End If
                    Else
                        BackColorBadQuality = True
                    End If
                End If
                If (Not BackColorBadQuality) And (Not BackColorTagV02Last) Then
                    ' Reached only when V01 and V02 are each unconfigured or good and False.
                    If m_BackColorV03TagPath <> "" Then
                        If m_BackgroundTagV03Quality Then
                            If m_BackgroundTagV03Value Then
                                BackColorTagV03Last = True
                            End If
                        Else
                            BackColorBadQuality = True
                        End If
                    End If
                    If (Not BackColorBadQuality) And (Not BackColorTagV03Last) Then
                        ' Reached only when V01 to V03 are each unconfigured or good and False.
                        If m_BackColorV04TagPath <> "" Then
                            If m_BackgroundTagV04Quality Then
                                If m_BackgroundTagV04Value Then
                                    BackColorTagV04Last = True
                                End If
                            Else
                                BackColorBadQuality = True
                            End If
                        End If
                        If (Not BackColorBadQuality) And (Not BackColorTagV04Last) Then
                            ' The last step of the walk.
                            If m_BackColorV05TagPath <> "" Then
                                If m_BackgroundTagV05Quality Then
                                    If m_BackgroundTagV05Value Then
                                        BackColorTagV05Last = True
                                    End If
                                Else
                                    BackColorBadQuality = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The bad-quality colour outranks every True colour. BackColorOPCSystemsFalse is used
            ' only when every configured slot is good and False.
            If BackColorBadQuality Then
                ' A bad slot found by the walk outranks every lower True slot.
                Me.BackColor = CType(m_BackColorBadQualityColor, System.Drawing.Color)
            ElseIf BackColorTagV01Last Then
                ' V01 True always wins over the lower slots.
                Me.BackColor = CType(m_BackColorTrue, System.Drawing.Color)
            ElseIf BackColorTagV02Last Then
                Me.BackColor = CType(m_BackColorV02True, System.Drawing.Color)
            ElseIf BackColorTagV03Last Then
                Me.BackColor = CType(m_BackColorV03True, System.Drawing.Color)
            ElseIf BackColorTagV04Last Then
                Me.BackColor = CType(m_BackColorV04True, System.Drawing.Color)
            ElseIf BackColorTagV05Last Then
                Me.BackColor = CType(m_BackColorV05True, System.Drawing.Color)
            Else
                ' Reached when every configured slot is good and False.
                Me.BackColor = CType(m_BackColorFalse, System.Drawing.Color)
            End If
        End If
        ' Enabled is set directly on each matching update. No state is cached, so the latest
        ' update alone decides.
        If m_EnabledTagPath = FullTagPath Then
            If Quality Then
                Try
                    ' Uses the same truth rule as the colour chains.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' A non-zero or non-empty value gives EnabledOPCSystemsOnTrue, and
                            ' zero or empty gives its inverse. With OnTrue set to False, the box
                            ' is enabled only while the tag is zero or empty.
                            If ValueDouble <> 0 Then
                                ' Example: with OnTrue True, a value of 3 enables the box and 0
                                ' disables it.
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' The text is not parsed, so "0" counts as non-empty and applies
                            ' m_EnabledOnTrue.
                            If ValueString <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        ' Not reached while Quality is True.
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure in the Select applies the bad-quality Enabled state.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                ' Bad quality, null and unsupported types all force the configured bad-quality
                ' Enabled state, not the last good one.
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If
        ' Left is written on each matching update, using Int(gain * value) + offset.
        If m_Location_X_TagPath = FullTagPath Then
            If Quality Then
                Try
                    ' Holds the value widened to Double before the gain is applied.
                    Dim ValueDoubleTemp As Double
                    ' The final pixel position after conversion to Integer.
                    Dim ValueLocation_X As Integer
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Position formula. Int rounds down toward negative infinity, and then
                            ' the integer offset is added. Example: 37.8 with gain 2 and offset 10
                            ' gives Int(75.6) + 10 = 85, and -2.5 with gain 1 gives -3. CType
                            ' throws OverflowException outside the Integer range or for NaN, and
                            ' the catch moves the control to the bad-quality position.
                            ValueLocation_X = CType(Int(ValueDouble * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            ' Assigning Left moves the control within its parent at once.
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.IntegerNumber
                            ' Widening an Integer to Double is exact.
                            ValueDoubleTemp = CType(ValueInteger, Double)
                            ' Example: 7 with gain 1.5 and offset 0 gives Int(10.5) = 10.
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                ' True counts as 1, so True with gain 100 and offset 20 gives Left
                                ' 120.
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.TextString
                            ' A numeric string is parsed with the current culture. Any other
                            ' non-empty string counts as 1 and an empty string as 0, so "abc" with
                            ' gain 50 and offset 10 places the control at 60.
                            If IsNumeric(ValueString) Then
                                ' Parsed with the current culture, so a decimal separator that the
                                ' culture does not use fails IsNumeric and falls to the non-empty
                                ' branch.
                                ValueDoubleTemp = Convert.ToDouble(ValueString)
                            ElseIf ValueString <> "" Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.LongInteger
                            ' Widened to Double. Values above 2^53 may lose their last digits, but
                            ' pixel positions in range are exact.
                            ValueDoubleTemp = CType(ValueLong, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.ULongInteger
                            ' Widened to Double, the same as Long.
                            ValueDoubleTemp = CType(ValueULong, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.UIntegerNumber
                            ' Widening a UInteger to Double is exact.
                            ValueDoubleTemp = CType(ValueUInteger, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.ShortInteger
                            ' Widening a Short to Double is exact.
                            ValueDoubleTemp = CType(ValueShort, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.UShortInteger
                            ' Widening a UShort to Double is exact.
                            ValueDoubleTemp = CType(ValueUShort, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.SByteInteger
                            ' Widening an SByte to Double is exact.
                            ValueDoubleTemp = CType(ValueSByte, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.ByteInteger
                            ' Widening a Byte to Double is exact.
                            ValueDoubleTemp = CType(ValueByte, Double)
                            ValueLocation_X = CType(Int(ValueDoubleTemp * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        Case UpdateDataTypes.SingleFloat
                            ' A Single multiplied by the Double gain is computed in Double, so the
                            ' result matches the other numeric cases.
                            ValueLocation_X = CType(Int(ValueSingle * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = ValueLocation_X
                        ' Not reached while Quality is True.
                        Case Else
                    End Select
                Catch ex As Exception
                    ' Exceptions here come only from the conversion to Integer. Falling back to
                    ' the bad-quality position keeps the control where bad quality would put it.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                ' Bad quality, null and unsupported types all move the control to the bad-quality
                ' X.
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If
        ' Top is written on each matching update, with the same formula as X.
        If m_Location_Y_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Dim ValueDoubleTemp As Double
                    Dim ValueLocation_Y As Integer
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: 2.9 with gain 10 and offset 0 gives Int(29.0) = 29.
                            ' Floating-point rounding in the product can make a value just below a
                            ' whole number drop one pixel.
                            ValueLocation_Y = CType(Int(ValueDouble * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.IntegerNumber
                            ValueDoubleTemp = CType(ValueInteger, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.LogicalDiscrete
                            ' True counts as 1 and False as 0.
                            If ValueLogical Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.TextString
                            ' A numeric string is parsed. Any other non-empty string counts as 1.
                            If IsNumeric(ValueString) Then
                                ValueDoubleTemp = Convert.ToDouble(ValueString)
                            ElseIf ValueString <> "" Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.LongInteger
                            ValueDoubleTemp = CType(ValueLong, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.ULongInteger
                            ValueDoubleTemp = CType(ValueULong, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.UIntegerNumber
                            ValueDoubleTemp = CType(ValueUInteger, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.ShortInteger
                            ValueDoubleTemp = CType(ValueShort, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.UShortInteger
                            ValueDoubleTemp = CType(ValueUShort, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.SByteInteger
                            ValueDoubleTemp = CType(ValueSByte, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.ByteInteger
                            ValueDoubleTemp = CType(ValueByte, Double)
                            ValueLocation_Y = CType(Int(ValueDoubleTemp * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case UpdateDataTypes.SingleFloat
                            ValueLocation_Y = CType(Int(ValueSingle * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = ValueLocation_Y
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failed conversion falls back to the bad-quality Y.
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                ' Bad quality, null and unsupported types set the bad-quality Y.
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If
        ' Width is written on each matching update, with Int(gain * value) + offset.
        If m_Size_Width_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Dim ValueDoubleTemp As Double
                    Dim ValueWidth As Integer
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Width uses the same Int(gain * value) + offset rule as the position.
                            ' Example: 40 with gain 2.5 and offset 0 gives 100.
                            ValueWidth = CType(Int(ValueDouble * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            ' The TextBox can still limit the width it keeps, for example through
                            ' MinimumSize or MaximumSize.
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.IntegerNumber
                            ValueDoubleTemp = CType(ValueInteger, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.LogicalDiscrete
                            ' True counts as 1, so with gain 0 and offset 80 every Boolean gives
                            ' width 80.
                            If ValueLogical Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.TextString
                            ' A numeric string is parsed. Any other non-empty string counts as 1.
                            If IsNumeric(ValueString) Then
                                ValueDoubleTemp = Convert.ToDouble(ValueString)
                            ElseIf ValueString <> "" Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.LongInteger
                            ValueDoubleTemp = CType(ValueLong, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.ULongInteger
                            ValueDoubleTemp = CType(ValueULong, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.UIntegerNumber
                            ValueDoubleTemp = CType(ValueUInteger, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.ShortInteger
                            ValueDoubleTemp = CType(ValueShort, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.UShortInteger
                            ValueDoubleTemp = CType(ValueUShort, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.SByteInteger
                            ValueDoubleTemp = CType(ValueSByte, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.ByteInteger
                            ValueDoubleTemp = CType(ValueByte, Double)
                            ValueWidth = CType(Int(ValueDoubleTemp * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case UpdateDataTypes.SingleFloat
                            ValueWidth = CType(Int(ValueSingle * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = ValueWidth
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failed conversion falls back to the bad-quality width.
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                ' Bad quality, null and unsupported types set the bad-quality width.
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If
        ' Height is written on each matching update, with the same formula.
        If m_Size_Height_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Dim ValueDoubleTemp As Double
                    Dim ValueHeight As Integer
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ValueHeight = CType(Int(ValueDouble * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            ' On a single-line TextBox with AutoSize on, Windows Forms keeps the
                            ' height at the font height. A tag-driven Height therefore shows only
                            ' when Multiline is set or AutoSize is off.
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.IntegerNumber
                            ValueDoubleTemp = CType(ValueInteger, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.LogicalDiscrete
                            ' True counts as 1 and False as 0.
                            If ValueLogical Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.TextString
                            ' A numeric string is parsed. Any other non-empty string counts as 1.
                            If IsNumeric(ValueString) Then
                                ValueDoubleTemp = Convert.ToDouble(ValueString)
                            ElseIf ValueString <> "" Then
                                ValueDoubleTemp = 1
                            Else
                                ValueDoubleTemp = 0
                            End If
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.LongInteger
                            ValueDoubleTemp = CType(ValueLong, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.ULongInteger
                            ValueDoubleTemp = CType(ValueULong, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.UIntegerNumber
                            ValueDoubleTemp = CType(ValueUInteger, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.ShortInteger
                            ValueDoubleTemp = CType(ValueShort, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.UShortInteger
                            ValueDoubleTemp = CType(ValueUShort, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.SByteInteger
                            ValueDoubleTemp = CType(ValueSByte, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.ByteInteger
                            ValueDoubleTemp = CType(ValueByte, Double)
                            ValueHeight = CType(Int(ValueDoubleTemp * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case UpdateDataTypes.SingleFloat
                            ValueHeight = CType(Int(ValueSingle * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = ValueHeight
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failed conversion falls back to the bad-quality height.
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                ' Bad quality, null and unsupported types set the bad-quality height.
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If
        If m_TagTagPath = FullTagPath Then
            ' The Tag property gets a string. The Text gain and offset are not applied, and string
            ' values skip the Text format template.
            If m_TagShowTimeStamp Then
                Try
                    ' The time stamp is written whatever the quality. A format error keeps the
                    ' previous Tag.
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                ' The focus rule for Text does not apply to Tag, so Tag updates even while the
                ' operator types.
                If Quality Then
                    Try
                        Select Case UpdateDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Only the Tag format properties are used here. Example: 12.34567
                                ' with the default "0.000" gives "12.346" in Tag, even when Text
                                ' shows a scaled value.
                                Me.Tag = ValueDouble.ToString(m_TagFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                ' Example: 1500 with "0" gives "1500", even when Text shows it
                                ' scaled.
                                Me.Tag = ValueInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If ValueLogical Then
                                    ' Only the Tag Boolean texts are used. The Text Boolean texts
                                    ' play no part here.
                                    Me.Tag = m_TagFormatBooleanTrue
                                Else
                                    Me.Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' The raw string goes into Tag unchanged, with no template.
                                Me.Tag = ValueString
                            Case UpdateDataTypes.LongInteger
                                Me.Tag = ValueLong.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Me.Tag = ValueULong.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Tag = ValueUInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Tag = ValueShort.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Tag = ValueUShort.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Tag = ValueSByte.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Tag = ValueByte.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Single values use the Tag float format directly, without
                                ' widening to Double.
                                Me.Tag = ValueSingle.ToString(m_TagFormatFloat)
                            Case Else
                        End Select
                    Catch ex As Exception
                        ' A format failure stores the Tag bad-quality text.
                        Me.Tag = m_TagBadQualityText
                    End Try
                Else
                    ' Bad quality, null and unsupported types store the bad-quality text.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
        End If
        ' Visible is set directly on each matching update. No state is cached.
        If m_VisibleTagPath = FullTagPath Then
            If Quality Then
                Try
                    ' Same truth rule as Enabled and the colour chains.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble <> 0 Then
                                ' Same rule as Enabled. With VisibleOPCSystemsOnTrue set to False,
                                ' the box shows only while the tag is zero or empty.
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogical Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' The text is not parsed, so "0" counts as non-empty and applies
                            ' m_VisibleOnTrue.
                            If ValueString <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        ' Not reached while Quality is True.
                        Case Else
                    End Select
                Catch ex As Exception
                    ' A failure in the Select applies the bad-quality Visible state.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                ' Bad quality forces VisibleOPCSystemsBadQualityVisible. A hidden control comes
                ' back only when a good non-zero update arrives or this setting is True.
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If
    End Sub
    ''' <summary>
    ''' The array grows by one slot per configured path, in this fixed order: Text, BackColor,
    ''' Enabled, ForeColor, X, Y, Width, Height, Tag, Visible, then the colour slots V02 to V05.
    ''' Duplicates are kept, so a path used by two properties appears twice.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' TagPaths(-1) declares a zero-length array. GetLength(0) starts at 0, and each ReDim
        ' Preserve adds exactly one element, which receives the new path.
        Dim TagPaths(-1) As String
        ' Example: Text "A", ForeColor "A" and Visible "B" give the list {"A", "A", "B"}.
        If m_TextTagPath <> "" Then
            ' ReDim Preserve copies the existing elements into an array one element longer.
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            ' The new last index is the old length, so the path fills the slot just added.
            TagPaths(TagPaths.GetLength(0) - 1) = m_TextTagPath
        End If
        ' The V01 background path comes second. V02 to V05 are added only after Visible.
        If m_BackColorTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_BackColorTagPath
        End If
        ' The Enabled path.
        If m_EnabledTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_EnabledTagPath
        End If
        ' The V01 foreground path. V02 to V05 follow the background slots at the end.
        If m_ForeColorTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_ForeColorTagPath
        End If
        ' The X path.
        If m_Location_X_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        ' The Y path.
        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        ' The Width path.
        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        ' The Height path.
        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        ' The Tag path.
        If m_TagTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_TagTagPath
        End If
        ' The Visible path.
        If m_VisibleTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_VisibleTagPath
        End If
        ' Background V02 to V05 follow.
        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        ' Foreground V02 to V05 come last.
        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If
        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If
        ' Returns a zero-length array, never Nothing, when no path is set, so the caller can check
        ' GetLength(0).
        Return TagPaths
    End Function
    ''' <summary>
    ''' m_HasFocus feeds every Text write in SetFinalValues and the tag-path setter.
    ''' </summary>
    Private Sub OPCControlsTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.GotFocus
        ' From here on, SetFinalValues stops writing Text while the focus option is on.
        m_HasFocus = True
    End Sub
    ''' <summary>
    ''' Leaving the box restores the display from the cached state. Any text typed and not sent with
    ''' Enter is discarded. Nothing happens when no Text path is configured.
    ''' </summary>
    Private Sub OPCControlsTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.LostFocus
        ' Cleared first, so updates that arrive after this point write Text again.
        m_HasFocus = False
        ' With no Text path, whatever the operator typed stays in the box.
        If m_TextTagPath <> "" Then
            If m_TextShowTimeStamp Then
                Try
                    ' Before any update arrives, m_LastTextTimeStamp is DateTime.MinValue. With
                    ' the default format the box then shows "01/01/0001 00:00:00.000".
                    Me.Text = m_LastTextTimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                ' m_LastTextQuality is False until the first good value, so before then the
                ' bad-quality text shows.
                If m_LastTextQuality Then
                    ' The cached text is shown. It may be a value newer than anything seen while
                    ' the box had focus.
                    Me.Text = m_LastTextValue
                Else
                    ' Shown both before the first good value and after any bad one.
                    Me.Text = m_TextBadQualityText
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' e.Handled and SuppressKeyPress are not set, so the TextBox still processes the Enter key
    ''' itself.
    ''' </summary>
    Private Sub OPCControlsTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' And evaluates both sides, which gives the same result here because both are Booleans.
        ' The value is written in the type the Text tag last reported, taken from
        ' m_LastTextDataType. Nothing happens when the Text path is empty.
        If e.KeyCode = Keys.Enter And m_TextSendValueOnEnter Then
            ' Becomes True only when a value has been converted and is ready to write. The range
            ' check can set it back to False.
            Dim SyncStatus As Boolean
            SyncStatus = False
            ' Stays empty unless a Text path is configured.
            Dim WriteTagPath As String = ""
            ' Assigned only together with SyncStatus, so it is read only when a conversion
            ' succeeded.
            Dim WriteValue As Object
            If m_TextTagPath <> "" Then
                ' The write always goes to the Text tag. No other configured path receives
                ' operator input.
                WriteTagPath = m_TextTagPath
                Try
                    ' Conversion exceptions inside this Select reach the outer catch, so nothing
                    ' is written and an error message appears. Examples are "2.5" for an integer
                    ' tag or 300 for a Byte. The range check below shows its own messages.
                    Select Case m_LastTextDataType
                        Case UpdateDataTypes.DoubleFloat
                            Dim ValueDouble As Double
                            ' Non-numeric text such as "abc" skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                ' Parsed with the current culture's number format.
                                ValueDouble = System.Convert.ToDouble(Me.Text)
                                ' A gain of exactly 0 leaves SyncStatus False, so nothing is
                                ' written and no message appears.
                                If m_TextGain <> 0 Then
                                    ' This inverts the display scaling: raw = (entered - offset) /
                                    ' gain. Example: gain 0.1, offset 5 and an entry of 30 give
                                    ' 250. A gain of 0 cannot be inverted, so nothing is written.
                                    ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                    WriteValue = ValueDouble
                                    SyncStatus = True
                                End If
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            Dim ValueInteger As Integer
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Convert.ToInt32(String) accepts only integer text. "2.5"
                                    ' passes IsNumeric but throws here.
                                    ValueInteger = System.Convert.ToInt32(Me.Text)
                                    WriteValue = ValueInteger
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ' Parsed as Double first, so "30.0" is accepted when scaling
                                    ' is active.
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Convert.ToInt32(Double) rounds to the nearest integer,
                                        ' with ties going to the even number. 2.5 becomes 2 and
                                        ' 3.5 becomes 4. The other integer types below follow the
                                        ' same rule.
                                        ValueInteger = System.Convert.ToInt32(ValueDouble)
                                        WriteValue = ValueInteger
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim ValueLogical As Boolean
                            ' The configured True and False display texts are matched first,
                            ' ignoring case through ToUpper. The text shown for a Boolean can
                            ' therefore be sent back unchanged.
                            If Me.Text.ToUpper = m_TextFormatBooleanTrue.ToUpper Then
                                ValueLogical = True
                                WriteValue = ValueLogical
                                SyncStatus = True
                            ElseIf Me.Text.ToUpper = m_TextFormatBooleanFalse.ToUpper Then
                                ValueLogical = False
                                WriteValue = ValueLogical
                                SyncStatus = True
                            ElseIf IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Any non-zero number is True and 0 is False. Example: "-1"
                                    ' and "2" both write True.
                                    ValueLogical = System.Convert.ToBoolean(System.Convert.ToDouble(Me.Text))
                                    WriteValue = ValueLogical
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' After unscaling, any non-zero result counts as True.
                                        ' With gain 10, entering 10 gives 1 and entering 5 gives
                                        ' 0.5, and both write True.
                                        ValueLogical = System.Convert.ToBoolean(ValueDouble)
                                        WriteValue = ValueLogical
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        ' No IsNumeric check is made, so any text is accepted.
                        Case UpdateDataTypes.TextString
                            Dim ValueString As String
                            ' The text is written exactly as typed, even when empty. Static text
                            ' added by TextOPCSystemsFormatString stays in it.
                            ValueString = Me.Text
                            WriteValue = ValueString
                            SyncStatus = True
                        Case UpdateDataTypes.LongInteger
                            Dim ValueLong As Long
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Convert.ToInt64 accepts integer text only. "2.5" throws and
                                    ' shows the write error message.
                                    ValueLong = System.Convert.ToInt64(Me.Text)
                                    WriteValue = ValueLong
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Rounds to the nearest integer, ties to even, as for the
                                        ' Integer case.
                                        ValueLong = System.Convert.ToInt64(ValueDouble)
                                        WriteValue = ValueLong
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.ULongInteger
                            Dim ValueULong As ULong
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Convert.ToUInt64 throws OverflowException for negative
                                    ' entries, so "-1" writes nothing.
                                    ValueULong = System.Convert.ToUInt64(Me.Text)
                                    WriteValue = ValueULong
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' A negative unscaled result throws OverflowException, and
                                        ' nothing is written.
                                        ValueULong = System.Convert.ToUInt64(ValueDouble)
                                        WriteValue = ValueULong
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            Dim ValueUInteger As UInteger
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Values above 4294967295 or below 0 throw, and the error
                                    ' message appears.
                                    ValueUInteger = System.Convert.ToUInt32(Me.Text)
                                    WriteValue = ValueUInteger
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Rounds to the nearest integer before the range is
                                        ' checked.
                                        ValueUInteger = System.Convert.ToUInt32(ValueDouble)
                                        WriteValue = ValueUInteger
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.ShortInteger
                            Dim ValueShort As Short
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Values outside -32768 to 32767 throw OverflowException.
                                    ValueShort = System.Convert.ToInt16(Me.Text)
                                    WriteValue = ValueShort
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Example: gain 0.1, offset 0 and an entry of 3276.8 give
                                        ' 32768, which throws.
                                        ValueShort = System.Convert.ToInt16(ValueDouble)
                                        WriteValue = ValueShort
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.UShortInteger
                            Dim ValueUShort As UShort
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Values outside 0 to 65535 throw OverflowException.
                                    ValueUShort = System.Convert.ToUInt16(Me.Text)
                                    WriteValue = ValueUShort
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Rounds before the range is checked. An unscaled 65535.5
                                        ' rounds to 65536, which throws.
                                        ValueUShort = System.Convert.ToUInt16(ValueDouble)
                                        WriteValue = ValueUShort
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.SByteInteger
                            Dim ValueSByte As SByte
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Values outside -128 to 127 throw OverflowException.
                                    ValueSByte = System.Convert.ToSByte(Me.Text)
                                    WriteValue = ValueSByte
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Rounds before the range is checked. An unscaled 127.5
                                        ' rounds to 128, which throws.
                                        ValueSByte = System.Convert.ToSByte(ValueDouble)
                                        WriteValue = ValueSByte
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.ByteInteger
                            Dim ValueByte As Byte
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' Values outside 0 to 255 throw OverflowException.
                                    ValueByte = System.Convert.ToByte(Me.Text)
                                    WriteValue = ValueByte
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' An unscaled 255.5 rounds to 256 under ties-to-even,
                                        ' which throws.
                                        ValueByte = System.Convert.ToByte(ValueDouble)
                                        WriteValue = ValueByte
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case UpdateDataTypes.SingleFloat
                            Dim ValueSingle As Single
                            ' Non-numeric text skips the write without any message.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    ' The Single is parsed straight from the text with unity
                                    ' scaling, so it does not pass through Double. Entries beyond
                                    ' Single range throw and write nothing.
                                    ValueSingle = System.Convert.ToSingle(Me.Text)
                                    WriteValue = ValueSingle
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        ' Narrowing from Double to Single keeps about seven
                                        ' significant digits.
                                        ValueSingle = System.Convert.ToSingle(ValueDouble)
                                        WriteValue = ValueSingle
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                        Case Else
                            ' This branch is reached only while m_LastTextDataType is still
                            ' NotSet, before the first good Text value. The entry is then written
                            ' as a Double.
                            If IsNumeric(Me.Text) Then
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    Dim ValueDouble As Double
                                    ' Written unscaled as a Double, since the tag's type is not
                                    ' yet known here.
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    WriteValue = ValueDouble
                                    SyncStatus = True
                                Else
                                    Dim ValueDouble As Double
                                    ValueDouble = System.Convert.ToDouble(Me.Text)
                                    If m_TextGain <> 0 Then
                                        ' Unscaled with the current gain and offset, then written
                                        ' as a Double.
                                        ValueDouble = (ValueDouble - m_TextOffset) / m_TextGain
                                        WriteValue = ValueDouble
                                        SyncStatus = True
                                    End If
                                End If
                            End If
                    End Select
                    ' The range check works in displayed units: the raw value is scaled again with
                    ' gain and offset. Raw 250 with gain 0.1 and offset 5 is compared as 30. A
                    ' Boolean compares as 1 or 0, and a non-numeric string throws and is rejected
                    ' with a message. A value equal to Low or High passes.
                    If SyncStatus AndAlso m_TextSendValueRangeEnable Then
                        ' Starts at 0. If the first Try fails, the second Try still compares this
                        ' 0 with the limits.
                        Dim ScaledValue As Double
                        Try
                            ' Example: a String write of "abc" throws here. The first message
                            ' appears, and when Low is above 0 a second, below-range message
                            ' follows.
                            ScaledValue = System.Convert.ToDouble(WriteValue)
                            If m_TextGain <> 1 Or m_TextOffset <> 0 Then 'scale for gain and offset values
                                ' The raw value is scaled back into displayed units before
                                ' comparison.
                                ScaledValue = (ScaledValue * m_TextGain) + m_TextOffset
                            End If
                        Catch ex As Exception
                            SyncStatus = False
                            MessageBox.Show(ex.Message, "Error Checking Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                        Try
                            ' Both limits are tested on their own, so a value can trigger two
                            ' messages when Low is above High.
                            If ScaledValue < m_TextSendValueRangeLow Then
                                SyncStatus = False
                                ' The limit in the message is formatted with the Text float
                                ' format. A Low of 0 therefore reads "0.000" with the defaults.
                                MessageBox.Show("The value entered was below the range " & m_TextSendValueRangeLow.ToString(m_TextFormatFloat), "Value Entered is Out of Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            ' Strict comparison, so a value equal to High passes.
                            If ScaledValue > m_TextSendValueRangeHigh Then
                                SyncStatus = False
                                MessageBox.Show("The value entered was above the range " & m_TextSendValueRangeHigh.ToString(m_TextFormatFloat), "Value Entered is Out of Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Catch ex As Exception
                            SyncStatus = False
                            MessageBox.Show(ex.Message, "Error Checking Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                    ' Only a value that passed conversion and, when enabled, the range check gets
                    ' here.
                    If SyncStatus Then
                        ' WriteTags takes parallel arrays. The path and value for one write sit at
                        ' the same index, here 0.
                        Dim ListOfTagPaths(0) As String
                        Dim ListOfTagValues(0) As Object
                        ' The Text tag path captured above.
                        ListOfTagPaths(0) = WriteTagPath
                        ' Boxed value whose type follows m_LastTextDataType.
                        ListOfTagValues(0) = WriteValue
                        ' Both overloads receive the same path and value arrays.
                        If m_TextSendValueOperatorEvent Then
                            Dim Description(0) As String
                            Dim Priority(0) As Integer
                            Dim Group(0) As String
                            Description(0) = m_TextSendValueOperatorEventDescription
                            Priority(0) = m_TextSendValueOperatorEventPriority
                            Group(0) = m_TextSendValueOperatorEventGroup
                            ' This overload also carries description, priority and group for the
                            ' operator event. Each is a one-element array parallel to the path
                            ' array.
                            ModuleOPCSystems.WriteTags(ListOfTagPaths, ListOfTagValues, False, Nothing, True, Description, Priority, Group, "", "")
                        Else
                            ' This overload sends no operator event.
                            ModuleOPCSystems.WriteTags(ListOfTagPaths, ListOfTagValues, "", "")
                        End If
                    End If
                Catch ex As Exception
                    ' Shows the exception message. Text keeps what the operator typed.
                    MessageBox.Show(ex.Message, "Error Writing Value", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' The dialog is chosen by TextOPCSystemsSendValueWithKeyboardType, and only an OK result
    ''' continues. Unlike Enter, the type comes from the keypad type, not from the tag's last
    ''' reported type. No gain or offset is removed from the entered value.
    ''' </summary>
    Private Sub OPCControlsTextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Nothing happens on Click unless the option is on. The Text path check follows.
        If m_TextSendValueWithKeyboardOnClick Then
            ' Same role as in KeyDown: True only once a value is ready to write.
            Dim SyncStatus As Boolean
            SyncStatus = False
            Dim WriteTagPath As String = ""
            ' Assigned only together with SyncStatus.
            Dim WriteValue As Object
            If m_TextTagPath <> "" Then
                ' The write always goes to the Text tag.
                WriteTagPath = m_TextTagPath
                ' Chooses the dialog from the keypad type, not from the tag's reported type.
                Select Case m_TextSendKeyPadType
                    Case KeyPadTypes.KeyPadEntryFloat
                        Dim ValueDouble As Double
                        ' A new dialog is created for each click and disposed after use.
                        Dim Form As New FormDataEntryOPCControls
                        ' ShowDialog blocks until the dialog closes. A form shown this way is
                        ' hidden, not disposed, on close, so the Dispose call below is needed.
                        Form.ShowDialog()
                        ' Cancel or closing the dialog leaves SyncStatus False, so nothing is
                        ' written.
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            ' Non-numeric entries open the number error dialog.
                            If IsNumeric(Form.TextBoxValue.Text) Then
                                Try
                                    ' Written as the entered number, with no gain or offset
                                    ' removed.
                                    ValueDouble = System.Convert.ToDouble(Form.TextBoxValue.Text)
                                    WriteValue = ValueDouble
                                    SyncStatus = True
                                Catch ex As Exception
                                    ' The error dialog is modal and is disposed as soon as it
                                    ' closes.
                                    Dim Form2 As New FormNumberErrorOPCControls
                                    Form2.ShowDialog()
                                    Form2.Dispose()
                                End Try
                            Else
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End If
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntryInteger
                        Dim ValueInteger As Integer
                        Dim Form As New FormDataEntryOPCControls
                        ' The integer and discrete keypads hide the decimal-point button. The
                        ' entered text is still checked below.
                        Form.ButtonPeriod.Visible = False
                        Form.ShowDialog()
                        ' Only OK continues.
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            ' Non-numeric entries open the number error dialog.
                            If IsNumeric(Form.TextBoxValue.Text) Then
                                Try
                                    ' Convert.ToInt32(String) throws for decimal text or values
                                    ' outside the Integer range, and the catch shows the number
                                    ' error dialog.
                                    ValueInteger = System.Convert.ToInt32(Form.TextBoxValue.Text)
                                    WriteValue = ValueInteger
                                    SyncStatus = True
                                Catch ex As Exception
                                    Dim Form2 As New FormNumberErrorOPCControls
                                    Form2.ShowDialog()
                                    Form2.Dispose()
                                End Try
                            Else
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End If
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntryDiscrete
                        Dim ValueLogical As Boolean
                        Dim Form As New FormDataEntryOPCControls
                        ' The decimal-point button is hidden for Boolean entry too.
                        Form.ButtonPeriod.Visible = False
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            ' Convert.ToBoolean runs first, and the numeric texts are tried only
                            ' in its catch.
                            Try
                                ' Convert.ToBoolean(String) accepts "True" and "False" in any
                                ' case. Other text falls back to "1" or "-1" for True and "0" for
                                ' False. Anything else shows the number error dialog.
                                ValueLogical = System.Convert.ToBoolean(Form.TextBoxValue.Text)
                                WriteValue = ValueLogical
                                SyncStatus = True
                            Catch ex As Exception
                                Try
                                    ' Only these exact strings are accepted. " 1" or "01" open the
                                    ' error dialog.
                                    If (Form.TextBoxValue.Text = "1") Or (Form.TextBoxValue.Text = "-1") Then
                                        WriteValue = True
                                        SyncStatus = True
                                    ElseIf (Form.TextBoxValue.Text = "0") Then
                                        WriteValue = False
                                        SyncStatus = True
                                    Else
                                        Dim Form2 As New FormNumberErrorOPCControls
                                        Form2.ShowDialog()
                                        Form2.Dispose()
                                    End If
                                Catch ex2 As Exception
                                    Dim Form2 As New FormNumberErrorOPCControls
                                    Form2.ShowDialog()
                                    Form2.Dispose()
                                End Try
                            End Try
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntryText
                        Dim ValueString As String
                        Dim Form As New FormDataEntryOPCControls
                        ' The full keypad dialog is shown, with its decimal-point button visible.
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            Try
                                ' The text keypads write whatever was entered, including an empty
                                ' string.
                                ValueString = Form.TextBoxValue.Text
                                WriteValue = ValueString
                                SyncStatus = True
                            Catch ex As Exception
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End Try
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntrySmallFloat
                        Dim ValueDouble As Double
                        ' The small dialog, with the same parsing as KeyPadEntryFloat.
                        Dim Form As New FormDataEntrySmall
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            If IsNumeric(Form.TextBoxValue.Text) Then
                                Try
                                    ' Parsed with the current culture and written unscaled.
                                    ValueDouble = System.Convert.ToDouble(Form.TextBoxValue.Text)
                                    WriteValue = ValueDouble
                                    SyncStatus = True
                                Catch ex As Exception
                                    Dim Form2 As New FormNumberErrorOPCControls
                                    Form2.ShowDialog()
                                    Form2.Dispose()
                                End Try
                            Else
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End If
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntrySmallInteger
                        Dim ValueInteger As Integer
                        ' The small dialog, with the same parsing as KeyPadEntryInteger.
                        Dim Form As New FormDataEntrySmall
                        ' Hides the small dialog's decimal-point button.
                        Form.ButtonPeriod.Visible = False
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            If IsNumeric(Form.TextBoxValue.Text) Then
                                Try
                                    ' Decimal text or values outside the Integer range throw and
                                    ' open the error dialog.
                                    ValueInteger = System.Convert.ToInt32(Form.TextBoxValue.Text)
                                    WriteValue = ValueInteger
                                    SyncStatus = True
                                Catch ex As Exception
                                    Dim Form2 As New FormNumberErrorOPCControls
                                    Form2.ShowDialog()
                                    Form2.Dispose()
                                End Try
                            Else
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End If
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntrySmallDiscrete
                        Dim ValueLogical As Boolean
                        ' The small dialog, with the same parsing as KeyPadEntryDiscrete.
                        Dim Form As New FormDataEntrySmall
                        Form.ButtonPeriod.Visible = False
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            Try
                                ' Convert.ToBoolean runs first, and the exact texts "1", "-1" and
                                ' "0" are tried only in its catch.
                                ValueLogical = System.Convert.ToBoolean(Form.TextBoxValue.Text)
                                WriteValue = ValueLogical
                                SyncStatus = True
                            Catch ex As Exception
                                Try
                                    ' Only these exact strings are accepted, as on the full
                                    ' dialog.
                                    If (Form.TextBoxValue.Text = "1") Or (Form.TextBoxValue.Text = "-1") Then
                                        WriteValue = True
                                        SyncStatus = True
                                    ElseIf (Form.TextBoxValue.Text = "0") Then
                                        WriteValue = False
                                        SyncStatus = True
                                    Else
                                        Dim Form2 As New FormNumberErrorOPCControls
                                        Form2.ShowDialog()
                                        Form2.Dispose()
                                    End If
                                Catch ex2 As Exception
                                    Dim Form2 As New FormNumberErrorOPCControls
                                    Form2.ShowDialog()
                                    Form2.Dispose()
                                End Try
                            End Try
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyPadEntrySmallText
                        Dim ValueString As String
                        ' The small dialog, with the same handling as KeyPadEntryText.
                        Dim Form As New FormDataEntrySmall
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            Try
                                ' Written unchanged, including an empty string.
                                ValueString = Form.TextBoxValue.Text
                                WriteValue = ValueString
                                SyncStatus = True
                            Catch ex As Exception
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End Try
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyBoardTextSmall
                        Dim ValueString As String
                        Dim Form As New FormKeyboard
                        ' The keyboard dialogs also write the entered text unchanged.
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            Try
                                ' Read from the keyboard dialog after it has closed.
                                ValueString = Form.TextBoxValue.Text
                                WriteValue = ValueString
                                SyncStatus = True
                            Catch ex As Exception
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End Try
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                    Case KeyPadTypes.KeyBoardTextMedium
                        Dim ValueString As String
                        ' The medium keyboard dialog, with the same handling as the small one.
                        Dim Form As New FormKeyboardMedium
                        Form.ShowDialog()
                        If Form.DialogResult = Windows.Forms.DialogResult.OK Then
                            Try
                                ' Written unchanged.
                                ValueString = Form.TextBoxValue.Text
                                WriteValue = ValueString
                                SyncStatus = True
                            Catch ex As Exception
                                Dim Form2 As New FormNumberErrorOPCControls
                                Form2.ShowDialog()
                                Form2.Dispose()
                            End Try
                        End If
                        ' Disposed whatever the dialog result.
                        Form.Dispose()
                End Select
                ' This Try wraps the range check, the write and the Text update.
                Try
                    ' A value that fails the range check shows a message box, and nothing is
                    ' written.
                    If SyncStatus AndAlso m_TextSendValueRangeEnable Then
                        ' Starts at 0. If the first conversion fails, 0 is still compared with the
                        ' limits.
                        Dim ScaledValue As Double
                        Try
                            ' Text entries from a keyboard throw here unless they are numeric, and
                            ' the range check then rejects them with a message.
                            ScaledValue = System.Convert.ToDouble(WriteValue)
                            If m_TextGain <> 1 Or m_TextOffset <> 0 Then 'scale for gain and offset values
                                ' The entered value is not unscaled before this line. Example:
                                ' entering 30 with gain 0.1 and offset 5 compares 0.1 * 30 + 5 = 8
                                ' with the limits.
                                ScaledValue = (ScaledValue * m_TextGain) + m_TextOffset
                            End If
                        Catch ex As Exception
                            SyncStatus = False
                            MessageBox.Show(ex.Message, "Error Checking Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                        Try
                            ' Strict comparison, so a value equal to Low passes.
                            If ScaledValue < m_TextSendValueRangeLow Then
                                SyncStatus = False
                                MessageBox.Show("The value entered was below the range " & m_TextSendValueRangeLow.ToString(m_TextFormatFloat), "Value Entered is Out of Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            ' Strict comparison, so a value equal to High passes.
                            If ScaledValue > m_TextSendValueRangeHigh Then
                                SyncStatus = False
                                MessageBox.Show("The value entered was above the range " & m_TextSendValueRangeHigh.ToString(m_TextFormatFloat), "Value Entered is Out of Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Catch ex As Exception
                            SyncStatus = False
                            MessageBox.Show(ex.Message, "Error Checking Range", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                    ' Exceptions from WriteTags or from updating Text reach the empty catch, so
                    ' the operator sees no error.
                    If SyncStatus Then
                        ' One-element arrays for a single write, as in KeyDown.
                        Dim ListOfTagPaths(0) As String
                        Dim ListOfTagValues(0) As Object
                        ' The Text tag path captured above.
                        ListOfTagPaths(0) = WriteTagPath
                        ' Boxed value whose type follows the keypad type.
                        ListOfTagValues(0) = WriteValue
                        ' Chooses the overload with or without the operator event.
                        If m_TextSendValueOperatorEvent Then
                            Dim Description(0) As String
                            Dim Priority(0) As Integer
                            Dim Group(0) As String
                            Description(0) = m_TextSendValueOperatorEventDescription
                            Priority(0) = m_TextSendValueOperatorEventPriority
                            Group(0) = m_TextSendValueOperatorEventGroup
                            ModuleOPCSystems.WriteTags(ListOfTagPaths, ListOfTagValues, False, Nothing, True, Description, Priority, Group, "", "")
                        Else
                            ' This overload sends no operator event.
                            ModuleOPCSystems.WriteTags(ListOfTagPaths, ListOfTagValues, "", "")
                        End If
                        ' After the write, Text shows the sent value through Convert.ToString,
                        ' which uses the current culture rather than the display format. The next
                        ' update from the tag replaces it, subject to the focus rule.
                        Me.Text = System.Convert.ToString(WriteValue)
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
End Class
