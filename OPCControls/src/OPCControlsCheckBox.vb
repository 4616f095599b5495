Imports System
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports OPCSystemsInterface.ModuleOPCSystems

''' <summary>
''' Extends the WinForms CheckBox so its Checked state, caption, colours, Enabled, Visible,
''' ImageIndex, Tag, position and size follow live values for configured tag paths, and so mouse or
''' key releases write a configured value to another path. Each path setter calls StartRuntime,
''' which passes every non-empty path from ListOfTagPaths, this instance's random id and the
''' UpdateValues delegate to AddControlGUID. Updates flow from UpdateValues through SetValues, which
''' uses Invoke to reach the UI thread, into SetFinalValues, which sets each property whose path
''' matches. ForeColor and BackColor each keep five slots walked in priority order. WriteValue
''' writes only after a Checked-path update.
''' </summary>
<Drawing.ToolboxBitmap(GetType(CheckBox))> Public Class OPCControlsCheckBox
    Inherits CheckBox

    ''' <summary>
    ''' The id under which this instance's paths are passed to AddControlGUID and RemoveControlGUID.
    ''' It is set once, in the constructor.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set once AddControlGUID has been called. UpdateValues drops data until then, and Dispose
    ''' calls RemoveControlGUID only when it is True.
    ''' </summary>
    Private m_InRuntime As Boolean
    ''' <summary>
    ''' Compared with FullTagPath in the last block of SetFinalValues. That block is the only code
    ''' that sets m_EnableSetValue to True. So until an update carrying exactly this string has been
    ''' applied, mouse and key releases write nothing, even with SetValueOPCSystems on and a target
    ''' path set. The path is also listed by ListOfTagPaths, so assigning it at runtime both resets
    ''' the write gate and puts the path in the next list sent.
    ''' </summary>
    Private m_CheckedTagPath As String = ""
    ''' <summary>
    ''' Checked state used in three situations: an update with bad quality, an update whose value
    ''' fails to convert, and the moment a different Checked path is assigned at runtime. With the
    ''' default True, a freshly bound box appears ticked until the first good value arrives, and a
    ''' source that goes bad later ticks it again whatever the last good value was.
    ''' </summary>
    Private m_CheckedBadQualityChecked As Boolean = True
    ''' <summary>
    ''' Sets the sense of the mapping from the tag's truth to Checked. True ticks the box for a true
    ''' value and False inverts that. Truth uses the rule shared with the colours, Enabled and
    ''' Visible: non-zero numbers and non-empty strings are true.
    ''' </summary>
    Private m_CheckedOnTrue As Boolean = True
    ''' <summary>
    ''' Master switch read only by WriteValue. Turning it on is not enough by itself: at the moment
    ''' of the release m_EnableSetValue must also be True and the target path must not be empty. The
    ''' default False means a newly placed control never writes.
    ''' </summary>
    Private m_SetValue As Boolean = False
    ''' <summary>
    ''' Write target. It is not monitored, so the control never reads back what it writes here. The
    ''' Checked state on screen comes from CheckedOPCSystems_Tag, which may be the same path or
    ''' another one. If it is another one, the box can show a state that differs from the value just
    ''' written.
    ''' </summary>
    Private m_SetValueTagPath As String = ""
    ''' <summary>
    ''' Chooses which Checked/UnChecked pair WriteValue boxes. The other three pairs keep their
    ''' values but are ignored while a different type is selected, so switching back restores the
    ''' earlier pair without re-entering it.
    ''' </summary>
    Private m_SetValueDataType As DataTypeTypes = OPCControlsCheckBox.DataTypeTypes.LogicalDiscrete
    ''' <summary>
    ''' The float pair starts at 0 for both states, so switching the data type to FloatNumber
    ''' without setting these writes 0 whether the box is ticked or not. The integer pair below
    ''' behaves the same way.
    ''' </summary>
    Private m_SetValueFloatValueChecked As Double
    Private m_SetValueFloatValueUnChecked As Double
    Private m_SetValueIntegerValueChecked As Integer
    Private m_SetValueIntegerValueUnChecked As Integer
    ''' <summary>
    ''' The Boolean pair defaults to True when ticked and False when not. The default data type is
    ''' LogicalDiscrete, so with no other settings the box writes its own state as a Boolean.
    ''' </summary>
    Private m_SetValueBooleanValueChecked As Boolean = True
    Private m_SetValueBooleanValueUnChecked As Boolean = False
    ''' <summary>
    ''' The string pair starts empty, so choosing TextString without setting these writes an empty
    ''' string for both states.
    ''' </summary>
    Private m_SetValueStringValueChecked As String = ""
    Private m_SetValueStringValueUnChecked As String = ""
    ''' <summary>
    ''' When True, WriteValue builds one-element description, priority and group arrays and uses the
    ''' longer WriteTags call. When False the shorter call is used and the three fields below are
    ''' not read at all.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    ''' <summary>
    ''' Default group name sent with an operator event. It equals the DefaultValue string on
    ''' SetValueOperatorEventGroup, so the designer writes the group only after it has been changed.
    ''' </summary>
    Private m_SetValueOperatorEventGroup As String = "Operator Events"
    ''' <summary>
    ''' Gate for WriteValue. It starts False and becomes True only after an update for
    ''' CheckedOPCSystems_Tag has been applied. Changing that path drops it back to False.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False

    ''' <summary>
    ''' Path whose value becomes the caption. Text is the CheckBox's visible label, so once this is
    ''' bound the label the designer typed is replaced by the live value, or by the bad-quality
    ''' text, as soon as the path changes at runtime.
    ''' </summary>
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Caption shown when the Text path reports bad quality, delivers Nothing or an unsupported
    ''' type, or its formatting throws, and at the moment a different Text path is assigned at
    ''' runtime.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' Custom numeric format for Double and Single values. "0.000" always shows three decimals: 2
    ''' becomes "2.000" and 0.12345 becomes "0.123".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    ''' <summary>
    ''' Custom numeric format shared by all eight integer types. "0" prints the digits only, so 1234
    ''' shows as "1234" with no group separator.
    ''' </summary>
    Private m_TextFormatInteger As String = "0"
    ''' <summary>
    ''' Literal caption for a true Boolean. It is assigned as is and not used as a format string.
    ''' The false counterpart follows.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' Composite format passed to String.Format with the string value as argument zero. The default
    ''' "{0}" shows the string unchanged.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' Custom DateTime format applied to the update's timestamp. In such formats "/" and ":" are
    ''' replaced by the current culture's date and time separators, and "fff" gives milliseconds, so
    ''' the same timestamp can display differently on machines with different cultures.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    ''' <summary>
    ''' Primary BackColor slot, first in the walk. It is the only slot with its own False colour and
    ''' bad-quality colour. V02 to V05 have just a path and a True colour and reuse both of these.
    ''' </summary>
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' Colours are held in Object fields and read back with DirectCast to Color. Only Color values
    ''' may be stored here, and the setters store nothing else.
    ''' </summary>
    Private m_BackColorTrue As Object = System.Drawing.Color.Lime
    ''' <summary>
    ''' Used when every configured BackColor slot is good and false. Because it belongs to the
    ''' primary slot, a setup that binds only V02 to V05 still ends on this colour when all of them
    ''' are false.
    ''' </summary>
    Private m_BackColorFalse As Object = System.Drawing.Color.Red
    ''' <summary>
    ''' Shown when the walk reaches a slot with bad quality, and painted at the moment any BackColor
    ''' path, primary or V02 to V05, is changed at runtime.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = System.Drawing.Color.Yellow

    ''' <summary>
    ''' Path whose truth drives Enabled. No state is stored for it between updates, and each update
    ''' for this path sets Enabled directly.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' Enabled value used for bad quality, a failed conversion and a freshly changed path. With the
    ''' default True, a source that goes bad leaves the box operable.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' True enables the box on a true value, and False enables it on a false one instead.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True

    ''' <summary>
    ''' Primary ForeColor slot, first in the ForeColor walk. As with BackColor, it alone owns the
    ''' False and bad-quality colours that V02 to V05 share.
    ''' </summary>
    Private m_ForeColorTagPath As String = ""
    ''' <summary>
    ''' Colour for a good, true primary ForeColor value. ForeColor is the caption colour of the
    ''' CheckBox.
    ''' </summary>
    Private m_ForeColorTrue As Object = System.Drawing.Color.DarkGreen
    Private m_ForeColorFalse As Object = System.Drawing.Color.DarkRed
    ''' <summary>
    ''' Caption colour used for bad quality. It is also painted at the moment any of the five
    ''' ForeColor paths changes at runtime.
    ''' </summary>
    Private m_ForeColorBadQualityColor As Object = System.Drawing.Color.Gray

    ''' <summary>
    ''' Path whose value, scaled by gain and offset, becomes ImageIndex, the index of the image
    ''' taken from the control's ImageList.
    ''' </summary>
    Private m_ImageIndexTagPath As String = ""
    ''' <summary>
    ''' -1 is ImageIndex's "no image" value, so bad quality shows no image by default.
    ''' </summary>
    Private m_ImageIndexBadQualityIndex As Integer = -1
    ''' <summary>
    ''' Gain and offset form Int(Value * Gain) + Offset. With defaults 1 and 0 a whole-number value
    ''' passes through unchanged and a fraction is floored, so 2.9 gives 2.
    ''' </summary>
    Private m_ImageIndexGain As Double = 1
    Private m_ImageIndexOffset As Integer = 0

    ''' <summary>
    ''' Path whose scaled value becomes Left, the control's X position inside its parent's client
    ''' area. The same value therefore places the box differently in different containers.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    ''' <summary>
    ''' 0 puts the control at the container's left edge when quality is bad.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Left = Int(Value * Gain) + Offset. With defaults 1 and 0 the control sits at the floor of
    ''' the value, so 120.6 gives 120.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    Private m_Location_X_Offset As Integer = 0

    ''' <summary>
    ''' Path whose scaled value becomes Top. Its bad-quality position 0 puts the control at the top
    ''' edge of the container.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Top = Int(Value * Gain) + Offset. With the defaults, whole numbers pass through. Example: 55
    ''' with gain 2 and offset -10 gives 100.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1
    Private m_Location_Y_Offset As Integer = 0

    ''' <summary>
    ''' Path whose scaled value becomes Width. Width and Height are bound separately, so a source
    ''' can stretch the box in one direction only.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' The bad-quality sizes, 100 by 16, are also the sizes applied the moment a new Width or
    ''' Height path is set at runtime.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    ''' <summary>
    ''' Width = Int(Value * Gain) + Offset. Example: a percentage of 40 with gain 3 and offset 20
    ''' gives 140 pixels.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1
    Private m_Size_Width_Offset As Integer = 0

    ''' <summary>
    ''' Path whose scaled value becomes Height. On bad quality the height returns to the bad-quality
    ''' height, 16 pixels by default.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    Private m_Size_Height_BadQualityHeight As Integer = 16
    ''' <summary>
    ''' Height = Int(Value * Gain) + Offset. Example: value 2 with gain 12 and offset 0 gives 24.
    ''' </summary>
    Private m_Size_Height_Gain As Double = 1
    Private m_Size_Height_Offset As Integer = 0

    ''' <summary>
    ''' Path whose formatted value is stored in the control's Tag property. Tag is not displayed,
    ''' but other code on the form can read it.
    ''' </summary>
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' Stored in Tag for bad quality, a Nothing or unsupported value, or a failed conversion, and
    ''' at the moment a different Tag path is assigned at runtime.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    ''' <summary>
    ''' The float and integer formats for Tag mirror the Text formats but are separate fields, so
    ''' Text and Tag bound to one path can show the same number differently, for example "3.142" in
    ''' the caption and "3.1" in Tag.
    ''' </summary>
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    ''' <summary>
    ''' Literal strings put into Tag for true and false Boolean values, with no format applied.
    ''' </summary>
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    Private m_TagShowTimeStamp As Boolean
    ''' <summary>
    ''' DateTime format used while TagShowTimeStamp is True. It is separate from the Text timestamp
    ''' format, so caption and Tag can show the time in different layouts.
    ''' </summary>
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    ''' <summary>
    ''' Path whose truth drives Visible. As with Enabled, no state is stored and each update sets
    ''' Visible directly.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    ''' <summary>
    ''' Visibility used for bad quality, a failed conversion and a freshly changed path. The default
    ''' True keeps the box on screen when its source is bad.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' True shows the box on a true value, and False shows it on a false one instead.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True

    ''' <summary>
    ''' Second BackColor slot. Each lower slot has only a path and a True colour. When it is good
    ''' and false it lets the walk pass on to the next slot, and when it is unset it is skipped.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    Private m_BackColorV02True As Object = System.Drawing.Color.Lime

    ''' <summary>
    ''' Third BackColor slot. The walk reaches it only when the primary and V02 are unset or good
    ''' and false.
    ''' </summary>
    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = System.Drawing.Color.Lime

    ''' <summary>
    ''' Fourth BackColor slot, reached only after the primary, V02 and V03 are unset or good and
    ''' false.
    ''' </summary>
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = System.Drawing.Color.Lime

    ''' <summary>
    ''' Fifth and last BackColor slot. If it is also unset or good and false, the walk ends with the
    ''' primary False colour.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = System.Drawing.Color.Lime

    ''' <summary>
    ''' Last known truth and quality of each BackColor slot, kept so the priority walk can be
    ''' rebuilt when any single slot updates. Quality starts False, so a slot counts as bad until
    ''' its first good update.
    ''' </summary>
    Private m_BackgroundTagV01Value As Boolean
    Private m_BackgroundTagV01Quality As Boolean
    Private m_BackgroundTagV02Value As Boolean
    Private m_BackgroundTagV02Quality As Boolean
    Private m_BackgroundTagV03Value As Boolean
    Private m_BackgroundTagV03Quality As Boolean
    Private m_BackgroundTagV04Value As Boolean
    Private m_BackgroundTagV04Quality As Boolean
    Private m_BackgroundTagV05Value As Boolean
    Private m_BackgroundTagV05Quality As Boolean

    ''' <summary>
    ''' Second ForeColor slot with its own path and True colour. The False and bad-quality colours
    ''' come from the primary slot.
    ''' </summary>
    Private m_ForeColorV02TagPath As String = ""
    Private m_ForeColorV02True As Object = System.Drawing.Color.DarkGreen

    ''' <summary>
    ''' Third ForeColor slot. The walk reaches it only when the primary and V02 are unset or good
    ''' and false.
    ''' </summary>
    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = System.Drawing.Color.DarkGreen

    ''' <summary>
    ''' Fourth ForeColor slot, next after V03 in the walk.
    ''' </summary>
    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = System.Drawing.Color.DarkGreen

    ''' <summary>
    ''' Fifth ForeColor slot, last in the walk before the primary False colour is chosen.
    ''' </summary>
    Private m_ForeColorV05TagPath As String = ""
    Private m_ForeColorV05True As Object = System.Drawing.Color.DarkGreen

    ''' <summary>
    ''' Same bookkeeping for the five ForeColor slots.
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

    ''' <summary>
    ''' Both delegates are created once per instance and reused. ControlUpdateDelegate is what
    ''' AddControlGUID receives together with this instance's id, and delegateCallback is what
    ''' Invoke runs on the UI thread.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    Private ControlUpdateDelegate As New DelegateControlUpdateValues(AddressOf UpdateValues)

    ''' <summary>
    ''' Field initializers have run before this body, so when Init creates the id every path is
    ''' still empty and every colour, format and gain has its default. Path values assigned
    ''' afterwards, for example by a form's designer code, arrive through the setters one at a time,
    ''' and each setter resends the list as it has grown so far.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Init()

    End Sub

    ''' <summary>
    ''' The getter always answers True and the setter discards its argument, so any value stored in
    ''' a form has no effect. DefaultValue(True) equals the getter's answer, so the designer never
    ''' writes this property.
    ''' </summary>
    <System.ComponentModel.Description("SyncConnection property always enabled."), _
   System.ComponentModel.DefaultValue(True), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property


    ''' <summary>
    ''' The Editor attribute gives the property grid a UITypeEditor for picking the path.
    ''' Designer-generated code on a running form also assigns through this setter. Because the
    ''' design-mode answer is fixed when the control is constructed, such a form takes the runtime
    ''' branch and shows the bad-quality Checked state as soon as the path is assigned.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for Checked Property"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property CheckedOPCSystems_Tag() As String
        Get
            Return m_CheckedTagPath
        End Get
        Set(ByVal Value As String)
            ' At runtime a new path shows the bad-quality state at once, and that state stays
            ' until the new path delivers an update. In the designer the displayed value is left
            ' alone.
            If Value <> m_CheckedTagPath Then
                ' A new Checked path blocks operator writes until its first update has set
                ' Checked. A click in the meantime writes nothing, even with SetValueOPCSystems
                ' on.
                m_EnableSetValue = False
                If Not IsDesignerHosted() Then
                    Me.Checked = m_CheckedBadQualityChecked
                End If
            End If
            ' The field is written after the bad-quality state is shown but before StartRuntime,
            ' so the list that StartRuntime sends already contains the new path.
            m_CheckedTagPath = Value
            ' StartRuntime runs even when the path is unchanged and resends the whole path list.
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True), _
   System.ComponentModel.Description("Checked when CheckedOPCSystems_Tag Quality is Bad"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property CheckedOPCSystemsBadQualityChecked() As Boolean
        Get
            Return m_CheckedBadQualityChecked
        End Get
        Set(ByVal Value As Boolean)
            ' Changing this does not recompute Checked. It takes effect the next time the Checked
            ' path reports bad quality or is changed.
            m_CheckedBadQualityChecked = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True), _
   System.ComponentModel.Description("Checked when CheckedOPCSystems_Tag is True.  Set to False to set Checked when CheckedOPCSystems_Tag is False."), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property CheckedOPCSystemsOnTrue() As Boolean
        Get
            Return m_CheckedOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' StartRuntime does not reapply the current value, so the new sense shows only after
            ' the next update for the Checked path.
            m_CheckedOnTrue = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
   System.ComponentModel.Description("OPC Systems Tag and Parameter to Set if SetValueOPCSystems is enabled when CheckBox Checked State Changes"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystems_Tag() As String
        Get
            Return m_SetValueTagPath
        End Get
        Set(ByVal Value As String)
            ' The write target is not in ListOfTagPaths. The StartRuntime call only resends the
            ' monitored paths.
            m_SetValueTagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Enable Setting Value of SetValueOPCSystems_Tag with Value on CheckBox Checked State Change"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystems() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)
            ' This only gates writing. No path changes, so there is nothing to resend.
            m_SetValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The designer writes SetValueOPCSystemsDataType only when this returns True. The property has
    ''' no DefaultValue attribute, so this method defines its default, which must match the field's
    ''' initial LogicalDiscrete.
    ''' </summary>
    Public Function ShouldSerializeSetValueOPCSystemsDataType() As Boolean
        ' Compares the enum by value. Any value other than LogicalDiscrete, including a number
        ' cast into the enum, counts as changed and is written by the designer.
        If m_SetValueDataType <> OPCControlsCheckBox.DataTypeTypes.LogicalDiscrete Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The type of value WriteValue sends to SetValueOPCSystems_Tag. Each member selects one
    ''' Checked/UnChecked pair of properties.
    ''' </summary>
    Public Enum DataTypeTypes
        ''' <summary>
        ''' FloatNumber is the zero value of the enum. The field is initialised to LogicalDiscrete,
        ''' so the default seen in the property grid is the third member and not this one.
        ''' </summary>
        FloatNumber
        IntegerNumber
        LogicalDiscrete
        TextString
    End Enum

    ''' <summary>
    ''' The signature must match SetFinalValues and the order of the Object array built in
    ''' SetValues, because Invoke binds the arguments by position.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)

    ''' <summary>
    ''' The runtime types SetFinalValues accepts from updates. Any other type is treated as bad
    ''' quality.
    ''' </summary>
    Private Enum UpdateDataTypes
        ''' <summary>
        ''' Each member stands for one exact runtime type tested at the top of SetFinalValues. Every
        ''' Select Case there lists all twelve members. A member added without a Case in some block
        ''' would match nothing in that block, leaving that property unchanged for values of the new
        ''' type.
        ''' </summary>
        DoubleFloat
        SingleFloat
        SByteInteger
        ByteInteger
        ShortInteger
        UShortInteger
        IntegerNumber
        UIntegerNumber
        LongInteger
        ULongInteger
        LogicalDiscrete
        TextString
    End Enum

    <System.ComponentModel.Description("Data Type to Write when SetValueOPCSystems is Enabled and CheckBox Check State is Changed"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsDataType() As DataTypeTypes
        Get
            Return m_SetValueDataType
        End Get
        Set(ByVal Value As DataTypeTypes)
            ' There is no StartRuntime call because no path changes. The data type is read only
            ' when WriteValue runs, so the next release uses the new type at once.
            m_SetValueDataType = Value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue(0.0#) matches the field's implicit 0, so an unchanged value is left out of
    ''' designer code.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0.0#), _
    System.ComponentModel.Description("Float Value to Write when CheckBox is Checked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsFloatValueChecked() As Double
        Get
            Return m_SetValueFloatValueChecked
        End Get
        Set(ByVal Value As Double)
            ' Read only at the moment of a mouse or key release. Changing it writes nothing. The
            ' next release while the box is ticked sends the new value.
            m_SetValueFloatValueChecked = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0.0#), _
    System.ComponentModel.Description("Float Value to Write when CheckBox is UnChecked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsFloatValueUnChecked() As Double
        Get
            Return m_SetValueFloatValueUnChecked
        End Get
        Set(ByVal Value As Double)
            m_SetValueFloatValueUnChecked = Value
        End Set
    End Property

    ''' <summary>
    ''' Default 0 matches the field's implicit value, so the designer writes the property only after
    ''' it has been changed.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Integer Value to Write when CheckBox is Checked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsIntegerValueChecked() As Integer
        Get
            Return m_SetValueIntegerValueChecked
        End Get
        Set(ByVal Value As Integer)
            ' As with the float pair, nothing is sent when this changes. The next release while
            ' the box is unticked writes it.
            m_SetValueIntegerValueChecked = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Integer Value to Write when CheckBox is UnChecked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsIntegerValueUnChecked() As Integer
        Get
            Return m_SetValueIntegerValueUnChecked
        End Get
        Set(ByVal Value As Integer)
            m_SetValueIntegerValueUnChecked = Value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue(True) matches the field initializer. The unchecked counterpart defaults to
    ''' False, so the default pair mirrors the box's state.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Discrete Value to Write when CheckBox is Checked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsDiscreteValueChecked() As Boolean
        Get
            Return m_SetValueBooleanValueChecked
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueBooleanValueChecked = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Discrete Value to Write when CheckBox is UnChecked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsDiscreteValueUnChecked() As Boolean
        Get
            Return m_SetValueBooleanValueUnChecked
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueBooleanValueUnChecked = Value
        End Set
    End Property

    ''' <summary>
    ''' The empty-string default matches the initializer. The string pair is written as is, without
    ''' any format.
    ''' </summary>
    <System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("String Value to Write when CheckBox is Checked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsStringValueChecked() As String
        Get
            Return m_SetValueStringValueChecked
        End Get
        Set(ByVal Value As String)
            m_SetValueStringValueChecked = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("String Value to Write when CheckBox is UnChecked"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOPCSystemsStringValueUnChecked() As String
        Get
            Return m_SetValueStringValueUnChecked
        End Get
        Set(ByVal Value As String)
            m_SetValueStringValueUnChecked = Value
        End Set
    End Property

    ''' <summary>
    ''' Off by default, so writes use the shorter WriteTags call until this is enabled.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Enable Operator Event"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueOperatorEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent as the single element of the description array with every write while operator events
    ''' are on. The same text is used for ticking and unticking.
    ''' </summary>
    <System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Description for Operator Event"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent unchanged as an Integer. No range is checked here, so any Integer value reaches
    ''' WriteTags.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Priority for Operator Event"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue string must stay identical to the field initializer, or the designer will
    ''' write the group when it has not changed, or drop it when it has.
    ''' </summary>
    <System.ComponentModel.DefaultValue("Operator Events"), _
    System.ComponentModel.Description("Group Name for Operator Event"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Text is the CheckBox caption, so binding a path here replaces the designer's label with live
    ''' data or the bad-quality text once the path changes at runtime.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for Text Property"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_TextTagPath Then
                If Not IsDesignerHosted() Then
                    ' The caption shows the bad-quality text until the new path reports.
                    Me.Text = m_TextBadQualityText
                End If
            End If
            ' Stored after the caption change and before StartRuntime, so the list that is sent
            ' includes the new Text path.
            m_TextTagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("?????"), _
    System.ComponentModel.Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            ' The new text is not put into the current caption. It appears at the next bad update,
            ' failed conversion or Text path change.
            m_TextBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("0.000"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a Float number"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Formats are applied only as each update arrives, so the caption keeps its old
            ' formatting until the next update for the Text path. The StartRuntime call here just
            ' resends the unchanged path list.
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("0"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is an Integer number"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            ' Shared by Integer, Long, ULong, UInteger, Short, UShort, SByte and Byte values. Each
            ' is formatted with its own ToString, so the same pattern gives consistent text across
            ' widths.
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("True"), _
   System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and True"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Assigned as the caption literally. Zeros, braces or other format characters in it
            ' are not interpreted.
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("False"), _
    System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and False"), _
    System.ComponentModel.Category("OPC Systems")> _
        Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("{0}"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text."), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            ' Besides surrounding text, the format item can carry an alignment. For example
            ' "{0,10}" right-aligns the string value within ten characters and "{0,-10}"
            ' left-aligns it.
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Show Date and Time of value instead of value in Text property"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
    System.ComponentModel.Description("Format of Date and Time of value when TextShowTimeStamp is set to True"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property"), _
   System.ComponentModel.Category("OPC Systems")> _
   Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorTagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = DirectCast(m_BackColorBadQualityColor, System.Drawing.Color)
                    ' The primary slot is marked bad. Later walks triggered by other slots then
                    ' also give the bad-quality colour here until the new path delivers data.
                    m_BackgroundTagV01Quality = False
                End If
            End If
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The designer finds ShouldSerialize followed by the property name by reflection and calls it
    ''' to decide whether to write BackColorOPCSystemsTrue. The colour properties carry no
    ''' DefaultValue attribute, so this method alone defines their default.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        ' Color.Equals compares the colour's name and known-colour state as well as ARGB. A colour
        ' with Lime's ARGB made with FromArgb still counts as changed and is serialized. This
        ' check must match the field's initial Lime.
        If Not m_BackColorTrue.Equals(System.Drawing.Color.Lime) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag value is True"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorOPCSystemsTrue() As System.Drawing.Color
        Get
            ' Returning the Object field as a Color relies on implicit narrowing, which the
            ' compiler allows only with Option Strict Off. The cast succeeds because the field
            ' holds a boxed Color.
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The new colour is boxed into the field but not painted. It appears the next time an
            ' update for one of the five BackColor paths triggers the walk and the walk ends on
            ' the primary slot being true.
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        ' The default Red here must match the field's initial value, or the designer will write or
        ' drop the wrong colour.
        If Not m_BackColorFalse.Equals(System.Drawing.Color.Red) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag value is False"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorOPCSystemsFalse() As System.Drawing.Color
        Get
            Return m_BackColorFalse
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Painted only when the next walk finds every configured BackColor slot good and
            ' false.
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        ' The default Yellow here must match the field's initial bad-quality colour.
        If Not m_BackColorBadQualityColor.Equals(System.Drawing.Color.Yellow) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag Quality is Bad"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Not painted immediately. The next walk that reaches a bad slot, or the next
            ' BackColor path change at runtime, uses the new colour.
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Assigning a different path enables or disables the box at once, before the new source has
    ''' reported. Assigning the current path again changes nothing on screen but still resends the
    ''' list.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for Enabled Property"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_EnabledTagPath Then
                If Not IsDesignerHosted() Then
                    ' The bad-quality Enabled setting applies until the new path reports.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End If
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag Quality is Bad"), _
   System.ComponentModel.Category("OPC Systems")> _
   Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' The new setting applies only at the next bad update, failed conversion or path
            ' change. The current Enabled state is left as it is.
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable CheckBox when EnabledOPCSystems_Tag is False."), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' Not reapplied to the current value. The next update for the Enabled path uses the
            ' new sense.
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Only the primary slot is reset by this setter. V02 to V05 keep their stored truth and
    ''' quality, and the next walk combines them with whatever the new primary path reports.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property"), _
     System.ComponentModel.Category("OPC Systems")> _
   Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorTagPath Then
                If Not IsDesignerHosted() Then
                    ' The control shows the bad-quality colour now, and the primary slot stays bad
                    ' for later walks until its new path reports.
                    Me.ForeColor = DirectCast(m_ForeColorBadQualityColor, System.Drawing.Color)
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        ' DarkGreen must match the field's initial value.
        If Not m_ForeColorTrue.Equals(System.Drawing.Color.DarkGreen) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag value is True"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorOPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Boxed into the field. The caption colour changes only when the next ForeColor walk
            ' ends on the primary slot being true.
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        ' DarkRed must match the field's initial value.
        If Not m_ForeColorFalse.Equals(System.Drawing.Color.DarkRed) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag value is False"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorOPCSystemsFalse() As System.Drawing.Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Used by the next walk that finds every configured ForeColor slot good and false.
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        ' Gray must match the field's initial value.
        If Not m_ForeColorBadQualityColor.Equals(System.Drawing.Color.Gray) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad"), _
   System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = DirectCast(m_BackColorBadQualityColor, System.Drawing.Color)
                    ' Even a lower-priority slot change shows the bad-quality colour at once. The
                    ' slot stays bad until its new path reports.
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        ' Lime must match the V02 field's initial value. V03 to V05 use the same default.
        If Not m_BackColorV02True.Equals(System.Drawing.Color.Lime) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The V02 colour is chosen only when the primary slot is unset or good and false and
            ' V02 is good and true.
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV03TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = DirectCast(m_BackColorBadQualityColor, System.Drawing.Color)
                    ' Marking V03 bad matters only when the walk reaches it. While the primary or
                    ' V02 is good and true, later walks stop before V03 and ignore its state.
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        If Not m_BackColorV03True.Equals(System.Drawing.Color.Lime) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen when the primary and V02 are unset or good and false and V03 is good and
            ' true. Example: primary false, V02 unset and V03 true gives this colour.
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV04TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = DirectCast(m_BackColorBadQualityColor, System.Drawing.Color)
                    ' With the primary good and true, walks never reach V04, so this bad flag has
                    ' no effect. With the primary, V02 and V03 good and false, it gives the
                    ' bad-quality colour.
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        If Not m_BackColorV04True.Equals(System.Drawing.Color.Lime) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False"), _
  System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen when all higher BackColor slots are unset or good and false and V04 is good
            ' and true.
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV05TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = DirectCast(m_BackColorBadQualityColor, System.Drawing.Color)
                    ' V05 is last, so its bad flag shows the bad-quality colour only when every
                    ' higher configured slot is good and false.
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        If Not m_BackColorV05True.Equals(System.Drawing.Color.Lime) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False"), _
  System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV05OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen when every higher slot is unset or good and false and V05 is good and true.
            ' Otherwise V05's colour is never seen.
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    Me.ForeColor = DirectCast(m_ForeColorBadQualityColor, System.Drawing.Color)
                    ' V02 stays bad for the walk until its new path reports.
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        If Not m_ForeColorV02True.Equals(System.Drawing.Color.DarkGreen) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen when the primary ForeColor slot is unset or good and false and V02 is good
            ' and true.
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority"), _
        System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV03TagPath Then
                If Not IsDesignerHosted() Then
                    Me.ForeColor = DirectCast(m_ForeColorBadQualityColor, System.Drawing.Color)
                    ' V03 is marked bad for the walk. The walk reaches it only after the primary
                    ' and V02 prove to be unset or good and false.
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        If Not m_ForeColorV03True.Equals(System.Drawing.Color.DarkGreen) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen when the primary and V02 ForeColor slots are unset or good and false and V03
            ' is good and true.
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV04TagPath Then
                If Not IsDesignerHosted() Then
                    Me.ForeColor = DirectCast(m_ForeColorBadQualityColor, System.Drawing.Color)
                    ' The bad flag on V04 affects the caption colour only while all higher
                    ' ForeColor slots are unset or good and false.
                    m_ForeColorTagV04Quality = False
                End If
            End If
            m_ForeColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        If Not m_ForeColorV04True.Equals(System.Drawing.Color.DarkGreen) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen when all higher ForeColor slots are unset or good and false and V04 is good
            ' and true.
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV05TagPath Then
                If Not IsDesignerHosted() Then
                    Me.ForeColor = DirectCast(m_ForeColorBadQualityColor, System.Drawing.Color)
                    ' V05 ends the walk, so its bad flag is seen only when every higher configured
                    ' ForeColor slot is good and false.
                    m_ForeColorTagV05Quality = False
                End If
            End If
            m_ForeColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        If Not m_ForeColorV05True.Equals(System.Drawing.Color.DarkGreen) Then
            Return True
        Else
            Return False
        End If
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False"), _
 System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV05OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Chosen only when every higher ForeColor slot is unset or good and false and V05 is
            ' good and true.
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ImageIndex selects an image from the control's ImageList. The bound value is scaled by the
    ''' gain and offset below, not judged by the truth rule, so any number can pick any index.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), _
        GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for ImageIndex Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Public Property ImageIndexOPCSystems_Tag() As String
        Get
            Return m_ImageIndexTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ImageIndexTagPath Then
                If Not IsDesignerHosted() Then
                    ' The bad-quality index applies until the new path reports.
                    Me.ImageIndex = m_ImageIndexBadQualityIndex
                End If
            End If
            m_ImageIndexTagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("ImageIndex when ImageIndexOPCSystems_TagPath Quality is Bad"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue(-1)> _
        Public Property ImageIndexOPCSystemsBadQualityIndex() As Integer
        Get
            Return m_ImageIndexBadQualityIndex
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update, failed conversion or ImageIndex path change, not to
            ' the image shown now.
            m_ImageIndexBadQualityIndex = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The code applies Int to the product before adding the offset, exactly as this description
    ''' states.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to ImageIndexOPCSystems_TagPath for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(1.0#)> _
        Public Property ImageIndexOPCSystemsGain() As Double
        Get
            Return m_ImageIndexGain
        End Get
        Set(ByVal Value As Double)
            ' Not reapplied to the current index. The next update for the ImageIndex path uses the
            ' new gain.
            m_ImageIndexGain = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Offset Added to ImageIndexOPCSystems_Tag for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(0)> _
        Public Property ImageIndexOPCSystemsOffset() As Integer
        Get
            Return m_ImageIndexOffset
        End Get
        Set(ByVal Value As Integer)
            ' The offset is added after Int, so it is never scaled. Example: value 3 with gain 2
            ' and offset 1 gives Int(6) + 1 = 7.
            m_ImageIndexOffset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Left is measured from the left edge of the parent's client area. Changing this path at
    ''' runtime moves the box at once, before the new source reports.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.X Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_X_TagPath Then
                If Not IsDesignerHosted() Then
                    ' The control jumps to the bad-quality X position as soon as the path changes
                    ' at runtime.
                    Me.Left = m_Location_X_BadQualityPosition
                End If
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue(0)> _
        Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update, failed conversion or path change. The box does not
            ' move when this is set.
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(1.0#)> _
        Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' A negative gain reverses the motion. Example: value 10 with gain -1 and offset 300
            ' gives Int(-10) + 300 = 290, so the box moves left as the value rises.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue(0)> _
        Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            ' An offset in pixels added after flooring. It also applies when the value is 0, so
            ' value 0 places the box at exactly this X.
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Top is measured from the top of the parent's client area, so larger results move the box
    ''' down.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.Y Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_Y_TagPath Then
                If Not IsDesignerHosted() Then
                    ' The control jumps to the bad-quality Y position as soon as the path changes
                    ' at runtime.
                    Me.Top = m_Location_Y_BadQualityPosition
                End If
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue(0)> _
        Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(1.0#)> _
        Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            ' A fractional gain floors toward negative infinity. Example: value -5 with gain 0.3
            ' gives Int(-1.5) = -2.
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue(0)> _
        Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Width is in pixels. Setting it keeps Left, so updates for this path resize the box from its
    ''' left edge.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Width Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Width_TagPath Then
                If Not IsDesignerHosted() Then
                    ' The bad-quality width applies until the new path reports.
                    Me.Width = m_Size_Width_BadQualityWidth
                End If
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Width when Size_Width_OPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(100)> _
        Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(1.0#)> _
        Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            ' Example: a fraction 0.5 with gain 200 and offset 0 gives Int(100) = 100 pixels.
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(0)> _
        Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Setting Height keeps Top, so the box grows or shrinks downward from its top edge.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Height Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Height_TagPath Then
                If Not IsDesignerHosted() Then
                    ' The bad-quality height applies until the new path reports.
                    Me.Height = m_Size_Height_BadQualityHeight
                End If
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Height when Size_Height_OPCSystems_Tag Quality is Bad"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(16)> _
        Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(1.0#)> _
        Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            ' Example: value 3 with gain 8.5 gives Int(25.5) = 25.
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(0)> _
        Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' This binding replaces the control's Tag property, so any object other code placed in Tag is
    ''' overwritten on the next update or path change.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
     System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("OPC Systems Tag and Parameter for Tag Property"), _
     System.ComponentModel.Category("OPC Systems")> _
   Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_TagTagPath Then
                If Not IsDesignerHosted() Then
                    ' Tag holds the bad-quality text until the new path reports.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("?????")> _
    Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Not put into the current Tag. It takes effect at the next bad update, failed
            ' conversion or Tag path change.
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is a Float number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0.000")> _
    Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Used for Double and Single values. The stored Tag is not reformatted until the next
            ' update for the Tag path.
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0")> _
    Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("True")> _
    Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("False")> _
        Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Show Date and Time of value instead of value in Tag property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(False)> _
    Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Format of Date and Time of value when TagShowTimeStamp is set to True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
    Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A hidden control cannot be clicked or focused, so binding Visible also decides when operator
    ''' writes are possible.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Visible Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("")> _
        Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_VisibleTagPath Then
                If Not IsDesignerHosted() Then
                    ' The bad-quality visibility applies until the new path reports. With the
                    ' default True, a hidden control reappears.
                    Me.Visible = m_VisibleBadQualityVisible
                End If
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag Quality is Bad"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue(True)> _
        Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Applied at the next bad update, failed conversion or path change. The current
            ' visibility is unchanged.
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show CheckBox when VisibleOPCSystems_Tag is False."), _
        System.ComponentModel.Category("OPC Systems"), System.ComponentModel.DefaultValue(True)> _
        Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' Not reapplied to the current value. The next Visible update uses the new sense.
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property

    Private Sub Init()
        ' m_InstanceGUID starts as Nothing, which VB's = treats as equal to "". A new id is
        ' therefore made exactly once per instance.
        If m_InstanceGUID = "" Then
            CreateNewGUID()
        End If
        ' At construction every path is still "", so this call finds no paths and registers
        ' nothing. The registering happens in the property setters, which all end by calling
        ' StartRuntime.
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Becomes True at most once and is never cleared, so m_InDesignMode is worked out at most once
    ''' per instance.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Cached answer. It is meaningful only once m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Private m_InDesignMode As Boolean = False
    ''' <summary>
    ''' Called by Init and at the end of every path, format, colour and scaling setter, so it runs
    ''' many times while a form is built. Each run after the first path is set passes a list to
    ''' AddControlGUID again under the same id.
    ''' </summary>
    Private Sub StartRuntime()
        ' In the designer no paths are sent, so design surfaces get no live data.
        If IsDesignerHosted() Then
            Return
        End If
        ' Without an id there is nothing to register under, so the method stops before any list is
        ' built and AddControlGUID never receives an empty id.
        If m_InstanceGUID = "" Then
            Return
        End If
        ' The whole current list is rebuilt and sent each time, always under the same instance id.
        ' A setter that changes nothing still resends the list.
        Dim Paths() As String = ListOfTagPaths()
        ' With no paths configured the call is skipped, and m_InRuntime keeps whatever value it
        ' had.
        If Paths.GetLength(0) > 0 Then
            ' Each call carries the current complete list, so a path cleared on a property is
            ' absent from the next list that is sent.
            AddControlGUID(Paths, m_InstanceGUID, ControlUpdateDelegate)
            ' Once set, m_InRuntime is never cleared in this class. It lets UpdateValues accept
            ' data and lets Dispose call RemoveControlGUID.
            m_InRuntime = True
        End If
    End Sub
    ''' <summary>
    ''' Thin wrapper used by the setters and StartRuntime. Both names return the same cached answer.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' Friend, so other types in the assembly can ask the same cached question without starting a
    ''' check of their own.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        ' The answer is cached after the first successful check. The first call comes from the
        ' constructor through Init and StartRuntime, where LicenseManager.UsageMode shows whether
        ' a designer is creating the control. Later calls reuse that answer.
        If m_DesignModeHasBeenChecked Then
            ' Every call after the first successful check answers from the cache, so a control
            ' constructed at runtime never reports design mode later on.
            Return m_InDesignMode
        End If
        Try
            ' Designtime means the control is being created by a designer host.
            If (System.ComponentModel.LicenseManager.UsageMode = LicenseUsageMode.Designtime) Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If

        Catch Ex As Exception
            ' If reading UsageMode throws, this reports design mode without caching, so the next
            ' call tries again. Until it succeeds, no paths are registered and setters leave the
            ' displayed values alone.
            Return True
        End Try
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function

    Private Sub CreateNewGUID()
        ' Sixteen random bytes become the instance id, so it does not depend on time or machine.
        ' It is assigned only here, once per instance, so AddControlGUID and RemoveControlGUID in
        ' Dispose always receive the same string.
        Dim Bytes(15) As Byte
        Dim RNG As New RNGCryptoServiceProvider()
        RNG.GetBytes(Bytes)
        ' The generator is released right after its single use. The id depends only on the bytes
        ' already copied into the array.
        RNG.Dispose()
        Dim New_GUID As New System.Guid(Bytes)
        ' ToString without a format gives 32 hex digits in the hyphenated 36-character form. This
        ' is the string sent with every AddControlGUID call.
        m_InstanceGUID = New_GUID.ToString
    End Sub

    ''' <summary>
    ''' Target of ControlUpdateDelegate. It touches no control property itself. The UI work is left
    ''' to SetFinalValues after SetValues has moved the call onto the control's thread.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' Updates that arrive before any path list has been passed to AddControlGUID for this
        ' instance are ignored.
        If m_InRuntime = False Then
            Return
        End If
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)
        Try
            ' Invoke runs SetFinalValues on the thread that owns the control's handle and blocks
            ' the caller until it finishes, so every property below is set on the UI thread. If
            ' the handle does not exist yet or has been destroyed, Invoke throws. The path is then
            ' passed to AddRefreshTag instead of being applied.
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch Ex As Exception
            ' The exception is discarded and only the path is passed on, so this update's value,
            ' quality and timestamp are not kept in this class.
            AddRefreshTag(FullTagPath)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke. Each property block compares its own path with
    ''' FullTagPath independently, so a single update can set Text, ForeColor, BackColor, Enabled,
    ''' ImageIndex, Left, Top, Width, Height, Tag, Visible and Checked, in that order.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' ValueType is read only on branches where Quality is still True. Its default, the first
        ' member DoubleFloat, is never used for a bad-quality update.
        Dim ValueType As UpdateDataTypes
        ' Only the runtime types listed below count as good data. A Nothing value or any other
        ' type, such as Decimal, Date or an array, is downgraded to bad quality, so every bound
        ' property takes its bad-quality setting. The match is on the exact type, so a boxed enum
        ' does not match Integer.
        If Quality = True Then
            If Value Is Nothing Then
                ' A Nothing value is treated as bad even when the source reported good quality.
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                Dim DoubleFloat As Double = CType(Value, Double)
            ElseIf Value.GetType Is GetType(Integer) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                Dim IntegerNumber As Integer = CType(Value, Integer)
            ElseIf Value.GetType Is GetType(Boolean) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
            ElseIf Value.GetType Is GetType(String) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.TextString
                Dim TextString As String = CType(Value, String)
            ElseIf Value.GetType Is GetType(Long) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.LongInteger
                Dim LongInteger As Long = CType(Value, Long)
            ElseIf Value.GetType Is GetType(ULong) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                Dim ULongInteger As ULong = CType(Value, ULong)
            ElseIf Value.GetType Is GetType(UInteger) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                Dim UIntegerNumber As UInteger = CType(Value, UInteger)
            ElseIf Value.GetType Is GetType(Short) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                Dim ShortInteger As Short = CType(Value, Short)
            ElseIf Value.GetType Is GetType(UShort) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                Dim UShortInteger As UShort = CType(Value, UShort)
            ElseIf Value.GetType Is GetType(SByte) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                Dim SByteInteger As SByte = CType(Value, SByte)
            ElseIf Value.GetType Is GetType(Byte) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                Dim ByteInteger As Byte = CType(Value, Byte)
            ElseIf Value.GetType Is GetType(Single) Then
                ValueType = OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                Dim SingleFloat As Single = CType(Value, Single)
            Else
                ' Unlisted types fall through to bad quality rather than being converted.
                Quality = False
            End If
        End If
        If m_TextTagPath = FullTagPath Then
            ' The timestamp is shown ahead of any quality check. With TextShowTimeStamp on, Text
            ' shows the update's time even for bad or unsupported values.
            If m_TextShowTimeStamp = True Then
                Try
                    ' If the date format throws, the Catch is empty and Text keeps its previous
                    ' value.
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch Ex As Exception

                End Try
            ElseIf Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            ' Example: 3.14159 with "0.000" gives "3.142". ToString uses the
                            ' current culture's decimal separator.
                            Me.Text = DoubleFloat.ToString(m_TextFormatFloat)
                        ' Example: 7 with the integer format "000" gives "007". The same format is
                        ' used for every integer width below.
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            ' Every integer width, signed or unsigned, shares the single integer
                            ' format.
                            Me.Text = IntegerNumber.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                Me.Text = m_TextFormatBooleanTrue
                            Else
                                Me.Text = m_TextFormatBooleanFalse
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            ' The string value fills {0}. Example: "Level {0} m" with "12" gives
                            ' "Level 12 m". Literal braces must be doubled, and a format that
                            ' refers to {1} throws, so the Catch shows the bad-quality text.
                            Me.Text = System.String.Format(m_TextFormatString, TextString)
                        ' Long values share the integer format. Example: 5000000000 with "0" gives
                        ' "5000000000", which would not fit an Integer but formats directly here.
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            Me.Text = LongInteger.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            ' ULong values format from the ULong itself, so even the largest
                            ' values print exactly.
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            Me.Text = ULongInteger.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            Me.Text = UIntegerNumber.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            Me.Text = ShortInteger.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            Me.Text = UShortInteger.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            Me.Text = SByteInteger.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            Me.Text = ByteInteger.ToString(m_TextFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            ' Single values use the float format, the same as Double.
                            Me.Text = SingleFloat.ToString(m_TextFormatFloat)
                    End Select
                Catch Ex As Exception
                    ' Any formatting or conversion exception shows the bad-quality text rather
                    ' than leaving stale text.
                    Me.Text = m_TextBadQualityText
                End Try
            Else
                ' Reached for reported bad quality, and also for a Nothing value or an unsupported
                ' type, because the type test above has already turned those into bad quality.
                Me.Text = m_TextBadQualityText
            End If
        End If
        ' ForeColor is recomputed only when the update belongs to one of its five paths. Updates
        ' for other properties leave it untouched.
        Dim WriteForeColor As Boolean = False
        If m_ForeColorTagPath = FullTagPath Then
            ' Blocks are not exclusive. One path bound to several slots or properties updates each
            ' of them from the same value.
            WriteForeColor = True
            If Quality = True Then
                ' Quality is marked good before conversion, so the Catch below can take it back.
                m_ForeColorTagV01Quality = True
                Try
                    ' The truth rule shared by every colour slot and by Enabled, Visible and
                    ' Checked works as follows. Any non-zero number is true, and so is NaN,
                    ' because NaN <> 0. A string is true when it is not empty, so "0" and "False"
                    ' both count as true.
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            ' Negative zero compares equal to 0 and counts as false. A tiny value
                            ' such as 1E-300 counts as true, because no tolerance is applied.
                            If DoubleFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            ' A string made only of spaces is not empty and counts as true. Only a
                            ' zero-length string is false.
                            If TextString <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    ' A failed conversion marks the slot bad. The walk below then shows the
                    ' bad-quality colour if it reaches this slot.
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                ' The last known value is kept, but it is ignored while quality is bad.
                m_ForeColorTagV01Quality = False
            End If
        End If
        ' V02 is decoded exactly like the primary slot. When one path is bound to both the primary
        ' and V02, both receive the same truth. The walk then stops at the primary whenever it is
        ' true, so V02's colour cannot show.
        If m_ForeColorV02TagPath = FullTagPath Then
            WriteForeColor = True
            If Quality = True Then
                m_ForeColorTagV02Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_ForeColorTagV02Quality = False
                End Try
            Else
                ' V02 follows the same rules as the primary ForeColor slot, and its state is kept
                ' for the walk.
                m_ForeColorTagV02Quality = False
            End If
        End If
        ' V03 block. It uses the same decoding and stores V03's truth and quality for the walk.
        If m_ForeColorV03TagPath = FullTagPath Then
            WriteForeColor = True
            If Quality = True Then
                m_ForeColorTagV03Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_ForeColorTagV03Quality = False
                End Try
            Else
                m_ForeColorTagV03Quality = False
            End If
        End If
        ' V04 block, identical in form. Its result matters only when the walk gets past V03.
        If m_ForeColorV04TagPath = FullTagPath Then
            WriteForeColor = True
            If Quality = True Then
                m_ForeColorTagV04Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_ForeColorTagV04Quality = False
                End Try
            Else
                m_ForeColorTagV04Quality = False
            End If
        End If
        ' V05 block, the last slot. After all five blocks, WriteForeColor tells whether this
        ' update touched any ForeColor slot at all.
        If m_ForeColorV05TagPath = FullTagPath Then
            WriteForeColor = True
            If Quality = True Then
                m_ForeColorTagV05Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_ForeColorTagV05Quality = False
                End Try
            Else
                m_ForeColorTagV05Quality = False
            End If
        End If
        ' ForeColor is rebuilt from the stored state of all five slots whenever any one of them
        ' updates. Slots are walked from the primary tag down to V05, and slots with an empty path
        ' are skipped. The walk stops at the first slot that is true, whose colour then wins, or
        ' at the first slot with bad quality, which gives the bad-quality colour. If every
        ' configured slot is good and false, the False colour is used. Example: primary good and
        ' false, V02 bad, V03 good and true gives the bad-quality colour, because V02 is reached
        ' before V03.
        If WriteForeColor = True Then
            Dim Tag01Good As Boolean = False
            Dim Tag02Good As Boolean = False
            Dim Tag03Good As Boolean = False
            Dim Tag04Good As Boolean = False
            Dim Tag05Good As Boolean = False
            ' Quality flags start False and are set True only by a good update. Until every slot
            ' the walk reaches has had one, the walk ends at that slot with the bad-quality
            ' colour.
            Dim UseBadQualityColor As Boolean = False
            ' An empty primary path skips the slot rather than counting it as false, so a setup
            ' that uses only V02 to V05 starts the walk at V02.
            If m_ForeColorTagPath <> "" Then
                If m_ForeColorTagV01Quality = True Then
                    If m_ForeColorTagV01Value = True Then
                        Tag01Good = True
                    End If
                Else
                    UseBadQualityColor = True
                End If
            End If
            ' And evaluates both sides here, which is harmless because both are plain Boolean
            ' locals. A bad slot below the first true slot is never reached, so it cannot override
            ' that slot's colour.
            If UseBadQualityColor = False And Tag01Good = False Then
                ' Reached only when the primary slot is unset or good and false.
                If m_ForeColorV02TagPath <> "" Then
                    If m_ForeColorTagV02Quality = True Then
                        If m_ForeColorTagV02Value = True Then
                            Tag02Good = True
                        End If
                    Else
                        UseBadQualityColor = True
                    End If
                End If
                If UseBadQualityColor = False And Tag02Good = False Then
                    ' Reached only when both higher slots are unset or good and false.
                    If m_ForeColorV03TagPath <> "" Then
                        If m_ForeColorTagV03Quality = True Then
                            If m_ForeColorTagV03Value = True Then
                                Tag03Good = True
                            End If
                        Else
                            UseBadQualityColor = True
                        End If
                    End If
                    If UseBadQualityColor = False And Tag03Good = False Then
                        If m_ForeColorV04TagPath <> "" Then
                            If m_ForeColorTagV04Quality = True Then
                                If m_ForeColorTagV04Value = True Then
                                    Tag04Good = True
                                End If
                            Else
                                UseBadQualityColor = True
                            End If
                        End If
                        If UseBadQualityColor = False And Tag04Good = False Then
                            ' Last test. If V05 is unset or good and false, no flag is set and the
                            ' False colour follows.
                            If m_ForeColorV05TagPath <> "" Then
                                If m_ForeColorTagV05Quality = True Then
                                    If m_ForeColorTagV05Value = True Then
                                        Tag05Good = True
                                    End If
                                Else
                                    UseBadQualityColor = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Bad quality overrides every True colour, but only for slots the walk actually
            ' reached.
            If UseBadQualityColor = True Then
                Me.ForeColor = DirectCast(m_ForeColorBadQualityColor, System.Drawing.Color)
            Else
                If Tag01Good = True Then
                    ' The If chain follows the walk order, and at most one Tag flag can be True
                    ' because the walk stops at the first true slot.
                    Me.ForeColor = DirectCast(m_ForeColorTrue, System.Drawing.Color)
                ElseIf Tag02Good = True Then
                    Me.ForeColor = DirectCast(m_ForeColorV02True, System.Drawing.Color)
                ElseIf Tag03Good = True Then
                    Me.ForeColor = DirectCast(m_ForeColorV03True, System.Drawing.Color)
                ElseIf Tag04Good = True Then
                    Me.ForeColor = DirectCast(m_ForeColorV04True, System.Drawing.Color)
                ElseIf Tag05Good = True Then
                    Me.ForeColor = DirectCast(m_ForeColorV05True, System.Drawing.Color)
                Else
                    ' Reached when every configured slot is good and false. Example: primary good
                    ' and false with V02 to V05 unset gives this colour, and so does V02 alone
                    ' being good and false.
                    Me.ForeColor = DirectCast(m_ForeColorFalse, System.Drawing.Color)
                End If
            End If
        End If
        ' BackColor is recomputed only when the update belongs to one of its five paths.
        Dim WriteBackColor As Boolean = False
        ' Same per-slot decoding as ForeColor, writing the m_Background fields. The two colour
        ' groups are independent, so a path can drive BackColor without touching ForeColor.
        If m_BackColorTagPath = FullTagPath Then
            WriteBackColor = True
            If Quality = True Then
                ' Quality is marked good before conversion, so the Catch can take it back.
                m_BackgroundTagV01Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            ' Same numeric rule as ForeColor: 0.0 and -0.0 are false, and any
                            ' other value, however small, is true.
                            If DoubleFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    ' A conversion failure marks the slot bad for the walk.
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                m_BackgroundTagV01Quality = False
            End If
        End If
        ' V02 BackColor slot. It is decoded the same way and its truth and quality are stored for
        ' the walk.
        If m_BackColorV02TagPath = FullTagPath Then
            WriteBackColor = True
            If Quality = True Then
                m_BackgroundTagV02Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                m_BackgroundTagV02Quality = False
            End If
        End If
        ' V03 BackColor slot, stored for the walk like the others.
        If m_BackColorV03TagPath = FullTagPath Then
            WriteBackColor = True
            If Quality = True Then
                m_BackgroundTagV03Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                m_BackgroundTagV03Quality = False
            End If
        End If
        ' V04 BackColor slot. Its state counts only once the walk gets past V03.
        If m_BackColorV04TagPath = FullTagPath Then
            WriteBackColor = True
            If Quality = True Then
                m_BackgroundTagV04Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                m_BackgroundTagV04Quality = False
            End If
        End If
        ' V05 BackColor slot, the last one decoded before the walk runs.
        If m_BackColorV05TagPath = FullTagPath Then
            WriteBackColor = True
            If Quality = True Then
                m_BackgroundTagV05Quality = True
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch Ex As Exception
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                m_BackgroundTagV05Quality = False
            End If
        End If
        ' BackColor uses the same walk as ForeColor: primary first, then V02 to V05. Empty paths
        ' are skipped. The first true slot gives its colour and the first bad slot gives the
        ' bad-quality colour. If every configured slot is good and false, the False colour is
        ' used. Example: primary good and true with V04 bad gives BackColorOPCSystemsTrue, because
        ' the walk stops before V04.
        If WriteBackColor = True Then
            Dim Tag01Good As Boolean = False
            Dim Tag02Good As Boolean = False
            Dim Tag03Good As Boolean = False
            Dim Tag04Good As Boolean = False
            Dim Tag05Good As Boolean = False
            ' Every slot the walk reaches needs its own good update first. Until then, that slot
            ' ends the walk with the bad-quality colour.
            Dim UseBadQualityColor As Boolean = False
            ' As for ForeColor, an empty primary BackColor path is skipped and the walk starts at
            ' V02.
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality = True Then
                    If m_BackgroundTagV01Value = True Then
                        Tag01Good = True
                    End If
                Else
                    UseBadQualityColor = True
                End If
            End If
            If UseBadQualityColor = False And Tag01Good = False Then
                ' Reached only when the primary BackColor slot is unset or good and false.
                If m_BackColorV02TagPath <> "" Then
                    If m_BackgroundTagV02Quality = True Then
                        If m_BackgroundTagV02Value = True Then
                            Tag02Good = True
                        End If
                    Else
                        UseBadQualityColor = True
                    End If
                End If
                If UseBadQualityColor = False And Tag02Good = False Then
                    If m_BackColorV03TagPath <> "" Then
                        If m_BackgroundTagV03Quality = True Then
                            If m_BackgroundTagV03Value = True Then
                                Tag03Good = True
                            End If
                        Else
                            UseBadQualityColor = True
                        End If
                    End If
                    If UseBadQualityColor = False And Tag03Good = False Then
                        If m_BackColorV04TagPath <> "" Then
                            If m_BackgroundTagV04Quality = True Then
                                If m_BackgroundTagV04Value = True Then
                                    Tag04Good = True
                                End If
                            Else
                                UseBadQualityColor = True
                            End If
                        End If
                        If UseBadQualityColor = False And Tag04Good = False Then
                            ' Last BackColor test. Nothing set here leads to the primary False
                            ' colour.
                            If m_BackColorV05TagPath <> "" Then
                                If m_BackgroundTagV05Quality = True Then
                                    If m_BackgroundTagV05Value = True Then
                                        Tag05Good = True
                                    End If
                                Else
                                    UseBadQualityColor = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If UseBadQualityColor = True Then
                Me.BackColor = DirectCast(m_BackColorBadQualityColor, System.Drawing.Color)
            Else
                If Tag01Good = True Then
                    ' At most one Tag flag can be True here, because the walk stops at the first
                    ' true slot.
                    Me.BackColor = DirectCast(m_BackColorTrue, System.Drawing.Color)
                ElseIf Tag02Good = True Then
                    Me.BackColor = DirectCast(m_BackColorV02True, System.Drawing.Color)
                ElseIf Tag03Good = True Then
                    Me.BackColor = DirectCast(m_BackColorV03True, System.Drawing.Color)
                ElseIf Tag04Good = True Then
                    Me.BackColor = DirectCast(m_BackColorV04True, System.Drawing.Color)
                ElseIf Tag05Good = True Then
                    Me.BackColor = DirectCast(m_BackColorV05True, System.Drawing.Color)
                Else
                    ' The primary False colour. It is also used when only lower slots are
                    ' configured and all of them are good and false.
                    Me.BackColor = DirectCast(m_BackColorFalse, System.Drawing.Color)
                End If
            End If
        End If
        ' Example of the OnTrue setting for Enabled: with EnabledOPCSystemsOnTrue False, value 0
        ' enables the control and value 5 disables it.
        If m_EnabledTagPath = FullTagPath Then
            ' Enabled is set directly on each update. Unlike the colours, no value is stored, so
            ' an update for another path never revisits Enabled.
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                ' Disabling the control also stops the mouse and key releases that
                                ' call WriteValue, so a value that disables the box prevents
                                ' operator writes until it is enabled again.
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch Ex As Exception
                    ' A failed conversion applies the bad-quality Enabled setting.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                ' Covers reported bad quality as well as Nothing values and unsupported types.
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If
        ' ImageIndex uses gain and offset rather than the truth rule, so every supported value is
        ' first mapped to a number and then floored.
        If m_ImageIndexTagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            Dim NewValue As Integer
                            ' Int rounds down toward negative infinity before the offset is added,
                            ' and the sum is converted to Integer. Example: value 3, gain 2.5,
                            ' offset 10 gives Int(7.5) = 7, then 7 + 10 = 17. Value -1.2 with gain
                            ' 1 gives Int(-1.2) = -2. A result outside Integer range, or NaN,
                            ' throws in CType, and the Catch shows the bad-quality index.
                            NewValue = CType(Int(DoubleFloat * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            ' Integer sources are widened to Double first so that a fractional
                            ' gain applies. Example: 5 with gain 0.5 gives Int(2.5) = 2.
                            Dim IntegerNumber As Double = CType(Value, Integer)
                            Dim NewValue As Integer
                            NewValue = CType(Int(IntegerNumber * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            ' A Boolean maps to 1 or 0. With gain 1 and offset 0 the index is 1
                            ' when true and 0 when false. With gain 0 and offset 4 it is 4 either
                            ' way.
                            Dim LogicalDiscrete As Double
                            If CType(Value, Boolean) = True Then
                                LogicalDiscrete = 1
                            Else
                                LogicalDiscrete = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(LogicalDiscrete * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim ConvDouble As Double
                            Dim TextString As String = CType(Value, String)
                            If IsNumeric(TextString) Then
                                ConvDouble = Convert.ToDouble(TextString)
                            ElseIf TextString <> "" Then
                                ' A non-numeric, non-empty string counts as 1. Example: "Open"
                                ' with gain 3 and offset 2 gives Int(3) + 2 = 5.
                                ConvDouble = 1
                            Else
                                ' An empty string counts as 0, so the index is just the offset.
                                ConvDouble = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(ConvDouble * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            ' Long is widened to Double before scaling. Example: 12 with gain 0.25
                            ' gives Int(3) = 3.
                            Dim LongInteger As Double = CType(Value, Long)
                            Dim NewValue As Integer
                            NewValue = CType(Int(LongInteger * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            ' ULong values above 2^53 lose low bits when widened to Double. Any
                            ' result large enough to matter overflows Integer anyway and ends in
                            ' the Catch.
                            Dim ULongInteger As Double = CType(Value, ULong)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ULongInteger * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            ' Every UInteger is exact as a Double, so only the gain and offset
                            ' shape the result.
                            Dim UIntegerNumber As Double = CType(Value, UInteger)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UIntegerNumber * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Double = CType(Value, Short)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ShortInteger * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As Double = CType(Value, UShort)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UShortInteger * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As Double = CType(Value, SByte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SByteInteger * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Double = CType(Value, Byte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ByteInteger * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            ' The Single is multiplied by a Double gain, so the product and Int
                            ' work in Double.
                            Dim SingleFloat As Single = CType(Value, Single)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SingleFloat * m_ImageIndexGain) + m_ImageIndexOffset, Integer)
                            Me.ImageIndex = NewValue
                    End Select
                Catch Ex As Exception
                    ' Any exception in this block shows the bad-quality index. That covers
                    ' conversion overflow and the ImageIndex setter rejecting an index below -1.
                    Me.ImageIndex = m_ImageIndexBadQualityIndex
                End Try
            Else
                Me.ImageIndex = m_ImageIndexBadQualityIndex
            End If
        End If
        ' Same gain-and-offset formula as ImageIndex, applied to Left. Left is not stored between
        ' updates, so a later bad update jumps the box straight to the bad-quality position.
        If m_Location_X_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            Dim NewValue As Integer
                            ' Same formula for Left. Example: value 42.7, gain 2, offset 10 gives
                            ' Int(85.4) = 85, then 85 + 10 = 95 pixels from the container's left
                            ' edge.
                            NewValue = CType(Int(DoubleFloat * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            ' Integers are widened to Double so that a fractional gain works.
                            ' Example: 7 with gain 1.5 gives Int(10.5) = 10.
                            Dim IntegerNumber As Double = CType(Value, Integer)
                            Dim NewValue As Integer
                            NewValue = CType(Int(IntegerNumber * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Double
                            If CType(Value, Boolean) = True Then
                                ' True maps to 1 and False to 0, so with gain 100 and offset 20
                                ' the box sits at 120 or at 20.
                                LogicalDiscrete = 1
                            Else
                                LogicalDiscrete = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(LogicalDiscrete * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim ConvDouble As Double
                            Dim TextString As String = CType(Value, String)
                            If IsNumeric(TextString) Then
                                ' Numeric text is parsed. Example: "15.5" with gain 2 gives 31
                                ' where "." is the decimal separator.
                                ConvDouble = Convert.ToDouble(TextString)
                            ElseIf TextString <> "" Then
                                ' Non-numeric text counts as 1, so with the default gain and
                                ' offset any word moves the box to X = 1.
                                ConvDouble = 1
                            Else
                                ConvDouble = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(ConvDouble * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Double = CType(Value, Long)
                            Dim NewValue As Integer
                            NewValue = CType(Int(LongInteger * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As Double = CType(Value, ULong)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ULongInteger * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As Double = CType(Value, UInteger)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UIntegerNumber * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Double = CType(Value, Short)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ShortInteger * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As Double = CType(Value, UShort)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UShortInteger * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As Double = CType(Value, SByte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SByteInteger * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Double = CType(Value, Byte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ByteInteger * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SingleFloat * m_Location_X_Gain) + m_Location_X_Offset, Integer)
                            Me.Left = NewValue
                    End Select
                Catch Ex As Exception
                    ' A conversion or setter failure moves the control to the bad-quality X
                    ' position, just as bad quality does.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If
        ' Same formula applied to Top, with its own gain, offset and bad-quality position.
        If m_Location_Y_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            Dim NewValue As Integer
                            ' Same formula for Top. Example: value -3.5, gain 10, offset 200 gives
                            ' Int(-35) = -35, then -35 + 200 = 165.
                            NewValue = CType(Int(DoubleFloat * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            ' Example: 4 with gain 25 and offset 10 gives 110.
                            Dim IntegerNumber As Double = CType(Value, Integer)
                            Dim NewValue As Integer
                            NewValue = CType(Int(IntegerNumber * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Double
                            ' True gives 1 times the gain, so with gain 50 the box drops 50 pixels
                            ' when the value turns true.
                            If CType(Value, Boolean) = True Then
                                LogicalDiscrete = 1
                            Else
                                LogicalDiscrete = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(LogicalDiscrete * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim ConvDouble As Double
                            Dim TextString As String = CType(Value, String)
                            ' Same string rule as for X: numeric text is parsed, other non-empty
                            ' text is 1, and empty text is 0.
                            If IsNumeric(TextString) Then
                                ConvDouble = Convert.ToDouble(TextString)
                            ElseIf TextString <> "" Then
                                ConvDouble = 1
                            Else
                                ConvDouble = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(ConvDouble * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Double = CType(Value, Long)
                            Dim NewValue As Integer
                            NewValue = CType(Int(LongInteger * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As Double = CType(Value, ULong)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ULongInteger * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As Double = CType(Value, UInteger)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UIntegerNumber * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Double = CType(Value, Short)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ShortInteger * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As Double = CType(Value, UShort)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UShortInteger * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As Double = CType(Value, SByte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SByteInteger * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Double = CType(Value, Byte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ByteInteger * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SingleFloat * m_Location_Y_Gain) + m_Location_Y_Offset, Integer)
                            Me.Top = NewValue
                    End Select
                Catch Ex As Exception
                    ' A failed conversion places the control at the bad-quality Y position.
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If
        ' Same formula applied to Width. Example: value 0 with gain 5 and offset 0 gives a width
        ' of 0.
        If m_Size_Width_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            Dim NewValue As Integer
                            ' Same formula for Width. Example: value 0.75, gain 200, offset 20
                            ' gives Int(150) = 150, then 150 + 20 = 170.
                            NewValue = CType(Int(DoubleFloat * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            ' Example: 30 with gain 4 and offset 10 gives 130.
                            Dim IntegerNumber As Double = CType(Value, Integer)
                            Dim NewValue As Integer
                            NewValue = CType(Int(IntegerNumber * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Double
                            If CType(Value, Boolean) = True Then
                                LogicalDiscrete = 1
                            Else
                                LogicalDiscrete = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(LogicalDiscrete * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim ConvDouble As Double
                            Dim TextString As String = CType(Value, String)
                            ' Numeric text such as "80" gives 80 times the gain, and other
                            ' non-empty text counts as 1.
                            If IsNumeric(TextString) Then
                                ConvDouble = Convert.ToDouble(TextString)
                            ElseIf TextString <> "" Then
                                ConvDouble = 1
                            Else
                                ConvDouble = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(ConvDouble * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Double = CType(Value, Long)
                            Dim NewValue As Integer
                            NewValue = CType(Int(LongInteger * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As Double = CType(Value, ULong)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ULongInteger * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As Double = CType(Value, UInteger)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UIntegerNumber * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Double = CType(Value, Short)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ShortInteger * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As Double = CType(Value, UShort)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UShortInteger * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As Double = CType(Value, SByte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SByteInteger * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Double = CType(Value, Byte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ByteInteger * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SingleFloat * m_Size_Width_Gain) + m_Size_Width_Offset, Integer)
                            Me.Width = NewValue
                    End Select
                Catch Ex As Exception
                    ' A failed conversion restores the bad-quality width, which is 100 by default.
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If
        ' Same formula applied to Height, independently of Width.
        If m_Size_Height_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            Dim NewValue As Integer
                            ' Same formula for Height. Example: level 37 with gain 0.5 and offset
                            ' 16 gives Int(18.5) = 18, then 18 + 16 = 34.
                            NewValue = CType(Int(DoubleFloat * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            ' Example: 10 with gain 2.5 and offset 0 gives Int(25) = 25.
                            Dim IntegerNumber As Double = CType(Value, Integer)
                            Dim NewValue As Integer
                            NewValue = CType(Int(IntegerNumber * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Double
                            If CType(Value, Boolean) = True Then
                                LogicalDiscrete = 1
                            Else
                                LogicalDiscrete = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(LogicalDiscrete * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim ConvDouble As Double
                            Dim TextString As String = CType(Value, String)
                            ' Same string rule as the other scaled properties.
                            If IsNumeric(TextString) Then
                                ConvDouble = Convert.ToDouble(TextString)
                            ElseIf TextString <> "" Then
                                ConvDouble = 1
                            Else
                                ConvDouble = 0
                            End If
                            Dim NewValue As Integer
                            NewValue = CType(Int(ConvDouble * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Double = CType(Value, Long)
                            Dim NewValue As Integer
                            NewValue = CType(Int(LongInteger * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As Double = CType(Value, ULong)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ULongInteger * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As Double = CType(Value, UInteger)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UIntegerNumber * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Double = CType(Value, Short)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ShortInteger * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As Double = CType(Value, UShort)
                            Dim NewValue As Integer
                            NewValue = CType(Int(UShortInteger * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As Double = CType(Value, SByte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SByteInteger * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Double = CType(Value, Byte)
                            Dim NewValue As Integer
                            NewValue = CType(Int(ByteInteger * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            Dim NewValue As Integer
                            NewValue = CType(Int(SingleFloat * m_Size_Height_Gain) + m_Size_Height_Offset, Integer)
                            Me.Height = NewValue
                    End Select
                Catch Ex As Exception
                    ' A failed conversion restores the bad-quality height, which is 16 by default.
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If
        ' Tag receives strings only: formatted numbers, the Boolean texts, the raw string or a
        ' timestamp.
        If m_TagTagPath = FullTagPath Then
            ' As with Text, the timestamp wins over quality, and a format that throws leaves Tag
            ' unchanged.
            If m_TagShowTimeStamp = True Then
                Try
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch Ex As Exception

                End Try
            ElseIf Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            ' Uses the Tag float format, not the Text one. Example: 1.5 with "0.0"
                            ' gives "1.5".
                            Me.Tag = DoubleFloat.ToString(m_TagFormatFloat)
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            ' All integer widths share TagOPCSystemsFormatInteger, just as the
                            ' caption shares its integer format.
                            Me.Tag = IntegerNumber.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                ' Literal strings. No format is applied to them.
                                Me.Tag = m_TagFormatBooleanTrue
                            Else
                                Me.Tag = m_TagFormatBooleanFalse
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            ' String values go into Tag unformatted. There is no string format
                            ' setting for Tag.
                            Me.Tag = TextString
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            Me.Tag = LongInteger.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            Me.Tag = ULongInteger.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            Me.Tag = UIntegerNumber.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            Me.Tag = ShortInteger.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            Me.Tag = UShortInteger.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            Me.Tag = SByteInteger.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            Me.Tag = ByteInteger.ToString(m_TagFormatInteger)
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            Me.Tag = SingleFloat.ToString(m_TagFormatFloat)
                    End Select
                Catch Ex As Exception
                    ' Any conversion failure stores the bad-quality text in Tag.
                    Me.Tag = m_TagBadQualityText
                End Try
            Else
                ' Bad quality, a Nothing value or an unsupported type all store the bad-quality
                ' text.
                Me.Tag = m_TagBadQualityText
            End If
        End If
        ' Example of the OnTrue setting for Visible: with VisibleOPCSystemsOnTrue False, an empty
        ' string shows the control and "Stopped" hides it.
        If m_VisibleTagPath = FullTagPath Then
            ' Visible is set directly on each update and not stored, just like Enabled.
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                ' Hiding the box also stops clicks and key presses from reaching
                                ' it, so WriteValue cannot run while the box is hidden.
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch Ex As Exception
                    ' A failed conversion applies the bad-quality visibility.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If
        ' Checked is applied last, after every other property bound to the same path.
        If m_CheckedTagPath = FullTagPath Then
            ' Writes stay blocked while the tag's value is pushed into Checked. The flag is raised
            ' again at the end of this block.
            m_EnableSetValue = False
            ' Quality here already reflects the type test, so Nothing and unsupported types take
            ' the bad-quality branch.
            If Quality = True Then
                Try
                    Select Case ValueType
                        Case OPCControlsCheckBox.UpdateDataTypes.DoubleFloat
                            Dim DoubleFloat As Double = CType(Value, Double)
                            If DoubleFloat <> 0 Then
                                ' Example of the OnTrue setting for Checked: with
                                ' CheckedOPCSystemsOnTrue False, value 1 unchecks the box and
                                ' value 0 checks it.
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.IntegerNumber
                            ' Setting Checked from code raises CheckedChanged but not MouseUp or
                            ' KeyUp, so a value pushed in from the tag is not written back by
                            ' WriteValue.
                            Dim IntegerNumber As Integer = CType(Value, Integer)
                            If IntegerNumber <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LogicalDiscrete
                            Dim LogicalDiscrete As Boolean = CType(Value, Boolean)
                            If LogicalDiscrete = True Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.TextString
                            Dim TextString As String = CType(Value, String)
                            If TextString <> "" Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.LongInteger
                            Dim LongInteger As Long = CType(Value, Long)
                            If LongInteger <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ULongInteger
                            Dim ULongInteger As ULong = CType(Value, ULong)
                            If ULongInteger <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UIntegerNumber
                            Dim UIntegerNumber As UInteger = CType(Value, UInteger)
                            If UIntegerNumber <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ShortInteger
                            Dim ShortInteger As Short = CType(Value, Short)
                            If ShortInteger <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.UShortInteger
                            Dim UShortInteger As UShort = CType(Value, UShort)
                            If UShortInteger <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SByteInteger
                            Dim SByteInteger As SByte = CType(Value, SByte)
                            If SByteInteger <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.ByteInteger
                            Dim ByteInteger As Byte = CType(Value, Byte)
                            If ByteInteger <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                        Case OPCControlsCheckBox.UpdateDataTypes.SingleFloat
                            Dim SingleFloat As Single = CType(Value, Single)
                            If SingleFloat <> 0 Then
                                Me.Checked = m_CheckedOnTrue
                            Else
                                Me.Checked = Not m_CheckedOnTrue
                            End If
                    End Select
                Catch Ex As Exception
                    ' A conversion failure applies the bad-quality Checked state. Writes are still
                    ' re-enabled below.
                    Me.Checked = m_CheckedBadQualityChecked
                End Try
            Else
                ' Bad quality forces the configured Checked state. With the default True, the box
                ' appears ticked.
                Me.Checked = m_CheckedBadQualityChecked
            End If
            ' This is the only place that turns m_EnableSetValue back on, and it happens after
            ' Checked has been set from an update for CheckedOPCSystems_Tag, whether that update
            ' was good, bad or failed to convert. Until such an update has been applied, and again
            ' after that path is changed, WriteValue returns without writing. SetValueOPCSystems
            ' therefore depends on CheckedOPCSystems_Tag being set and receiving updates.
            m_EnableSetValue = True
        End If
    End Sub

    Private Function ListOfTagPaths() As String()
        ' The list starts empty, with an upper bound of -1, and grows by one slot per configured
        ' path. The order is fixed and duplicates are kept, so a path bound to both Text and
        ' Checked appears twice.
        Dim ReturnStringArray(-1) As String
        ' Nothing compares equal to "" under VB's <>, so an unset path is left out the same as an
        ' empty one.
        If m_TextTagPath <> "" Then
            ' ReDim Preserve to GetLength(0) makes the old length the new upper bound, adding one
            ' slot that the next line fills. Example: with Text and Enabled set, the array grows
            ' to length 1 holding the Text path, then to length 2 with the Enabled path.
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_TextTagPath
        End If
        If m_BackColorTagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_BackColorTagPath
        End If
        If m_EnabledTagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_EnabledTagPath
        End If
        If m_ForeColorTagPath <> "" Then
            ' The primary colour paths are listed among the other properties, and the V02 to V05
            ' colour paths follow after the Checked path.
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_ForeColorTagPath
        End If
        If m_ImageIndexTagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_ImageIndexTagPath
        End If
        If m_Location_X_TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        If m_TagTagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_TagTagPath
        End If
        If m_VisibleTagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_VisibleTagPath
        End If
        ' The SetValue target path is never added, so it is only written and never read back.
        If m_CheckedTagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_CheckedTagPath
        End If
        ' Each slot path is appended separately, so one path used by several slots appears once
        ' per slot.
        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If
        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve ReturnStringArray(ReturnStringArray.GetLength(0))
            ReturnStringArray(ReturnStringArray.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If
        ' When nothing is set, the result is an array of length 0 rather than Nothing, so
        ' StartRuntime can call GetLength(0) on it directly.
        Return ReturnStringArray
    End Function

    ''' <summary>
    ''' Every mouse-button release on the control calls WriteValue, whatever the button. Nothing
    ''' checks whether Checked changed, so the value for the current Checked state may be written
    ''' again.
    ''' </summary>
    Private Sub OPCControlsCheckBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        WriteValue()
    End Sub

    ''' <summary>
    ''' Every key release while the control has focus calls WriteValue too, including keys that do
    ''' not toggle the box.
    ''' </summary>
    Private Sub OPCControlsCheckBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' A key held down repeats KeyDown but produces one KeyUp, so each release writes once.
        WriteValue()
    End Sub

    ''' <summary>
    ''' Sends the value configured for the current Checked state to SetValueOPCSystems_Tag, with or
    ''' without an operator event.
    ''' </summary>
    Private Sub WriteValue()
        If m_EnableSetValue = False Then
            Return
        End If
        ' Both SetValueOPCSystems and a non-empty target path are required. A Nothing path counts
        ' as empty.
        If m_SetValue = True And m_SetValueTagPath <> "" Then
            Dim EnableWrite As Boolean = False
            Dim TagPath As String = m_SetValueTagPath
            Dim ValueToWrite As Object = Nothing
            ' Any exception from building or sending the write is swallowed. The box keeps its new
            ' Checked state even when WriteTags throws.
            Try
                ' The value follows Checked at the moment of the event. It is boxed as Double,
                ' Integer, Boolean or String according to SetValueOPCSystemsDataType.
                Select Case m_SetValueDataType
                    Case OPCControlsCheckBox.DataTypeTypes.FloatNumber
                        If Me.Checked = True Then
                            ' The Double is boxed into ValueToWrite. Example: with
                            ' FloatValueChecked 12.5 and the box ticked, TagValues(0) holds 12.5
                            ' as a Double.
                            ValueToWrite = m_SetValueFloatValueChecked
                        Else
                            ValueToWrite = m_SetValueFloatValueUnChecked
                        End If
                        EnableWrite = True
                    Case OPCControlsCheckBox.DataTypeTypes.IntegerNumber
                        If Me.Checked = True Then
                            ' Boxed as an Integer. With both integer values left at 0, ticking and
                            ' unticking both write 0.
                            ValueToWrite = m_SetValueIntegerValueChecked
                        Else
                            ValueToWrite = m_SetValueIntegerValueUnChecked
                        End If
                        EnableWrite = True
                    Case OPCControlsCheckBox.DataTypeTypes.LogicalDiscrete
                        If Me.Checked = True Then
                            ' With the defaults, the ticked state writes True and the unticked
                            ' state writes False.
                            ValueToWrite = m_SetValueBooleanValueChecked
                        Else
                            ValueToWrite = m_SetValueBooleanValueUnChecked
                        End If
                        EnableWrite = True
                    Case OPCControlsCheckBox.DataTypeTypes.TextString
                        If Me.Checked = True Then
                            ' The strings are written unchanged, with no format applied.
                            ValueToWrite = m_SetValueStringValueChecked
                        Else
                            ValueToWrite = m_SetValueStringValueUnChecked
                        End If
                        EnableWrite = True
                End Select
                ' EnableWrite stays False only if the data type holds a number outside the four
                ' members, which an enum field allows. In that case nothing is written.
                If EnableWrite = True Then
                    ' TagPaths(0) declares one element at index 0. Both arrays stay at length one,
                    ' pairing the path with its value by index.
                    Dim TagPaths(0) As String
                    Dim TagValues(0) As Object
                    TagPaths(0) = TagPath
                    TagValues(0) = ValueToWrite

                    ' The event arrays hold one element each, paired by index with TagPaths(0).
                    If m_SetValueOperatorEvent = True Then
                        Dim Descriptions(0) As String
                        Dim Priorities(0) As Integer
                        Dim Groups(0) As String
                        Descriptions(0) = m_SetValueOperatorEventDescription
                        Priorities(0) = m_SetValueOperatorEventPriority
                        Groups(0) = m_SetValueOperatorEventGroup
                        ' Ten arguments: the path and value arrays, then False, Nothing and True,
                        ' then the description, priority and group arrays, and finally the same
                        ' two empty strings the shorter call passes.
                        WriteTags(TagPaths, TagValues, False, Nothing, True, Descriptions, Priorities, Groups, "", "")
                    Else
                        ' Four arguments: the one-element path and value arrays and two empty
                        ' strings.
                        WriteTags(TagPaths, TagValues, "", "")
                    End If
                End If
            Catch Ex As Exception

            End Try
        End If
    End Sub

End Class
