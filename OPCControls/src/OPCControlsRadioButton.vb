' OPCControlsRadioButton
' 2008-R1
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Security

''' <summary>
''' A WinForms RadioButton whose Checked, Text, Enabled, ForeColor, BackColor, ImageIndex, position,
''' size, Tag and Visible properties follow live OPC Systems tag values, and which can write a
''' configured value to a tag when the operator checks it. Property setters store tag paths and call
''' StartRuntime, which registers the whole path list with ModuleOPCSystems under this instance's
''' GUID, with UpdateValues as the callback. Updates arrive through UpdateValues, SetValues marshals
''' them to the UI thread, and SetFinalValues matches the path against each binding and applies it.
''' WriteValue runs from MouseUp and KeyUp.
''' </summary>
<Global.System.Drawing.ToolboxBitmap(GetType(RadioButton))> _
Public Class OPCControlsRadioButton : Inherits System.Windows.Forms.RadioButton

#Region " Property Variables"

    ''' <summary>
    ''' Identity under which StartRuntime registers this control's paths with
    ''' ModuleOPCSystems.AddControlGUID. It stays empty until Init calls CreateNewGUID, and while it
    ''' is empty StartRuntime returns at once without registering anything, so path setters that run
    ''' earlier only store their value.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set True by StartRuntime once at least one path has been registered; nothing in this class
    ''' sets it back to False. UpdateValues drops each callback while it is False, so a control with
    ''' no bound paths ignores any update that reaches it.
    ''' </summary>
    Private m_InRuntime As Boolean

    ''' <summary>
    ''' Path of the tag that drives Checked. Empty means unbound, and ListOfTagPaths leaves empty
    ''' paths out of the registration list. Changing it at runtime closes the write gate
    ''' (m_EnableSetValue) until SetFinalValues handles an update for the new path.
    ''' </summary>
    Private m_CheckedTagPath As String = ""
    Private m_CheckedBadQualityChecked As Boolean = True 'Checked when Bad Quality
    Private m_CheckedOnTrue As Boolean = True 'Checked when Value True with Good Quality

    ''' <summary>
    ''' Master switch for writing, read by WriteValue. A click or key release writes only when this
    ''' is True, m_SetValueTagPath is non-empty, m_EnableSetValue is open and the button is Checked.
    ''' </summary>
    Private m_SetValue As Boolean = False
    ''' <summary>
    ''' Destination of WriteValue. ListOfTagPaths does not add it, so the control writes to this tag
    ''' but receives no updates for it unless the same path is also bound to one of the display
    ''' properties.
    ''' </summary>
    Private m_SetValueTagPath As String = ""
    ''' <summary>
    ''' Selects which of the four ...ValueChecked fields WriteValue sends. LogicalDiscrete is the
    ''' starting value, which is why ShouldSerializeSetValueOPCSystemsDataType persists only the
    ''' other three choices.
    ''' </summary>
    Private m_SetValueDataType As DataTypeTypes = DataTypeTypes.LogicalDiscrete
    ''' <summary>
    ''' m_SetValueFloatValueChecked through m_SetValueStringValueChecked hold one candidate value
    ''' per DataTypeTypes member. WriteValue sends only the one that matches m_SetValueDataType, and
    ''' only while Checked is True. The numeric ones start at zero, the Boolean at True and the
    ''' string at empty.
    ''' </summary>
    Private m_SetValueFloatValueChecked As Double
    Private m_SetValueIntegerValueChecked As Integer
    Private m_SetValueBooleanValueChecked As Boolean = True
    Private m_SetValueStringValueChecked As String = ""
    ''' <summary>
    ''' When True, WriteValue calls the longer WriteTags overload and passes the description,
    ''' priority and group below as one-element arrays next to the single path and value.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    Private m_SetValueOperatorEventGroup As String = "Operator Events"
    ''' <summary>
    ''' Gate checked first in WriteValue. Declared False, set True by Init during construction,
    ''' cleared by CheckedOPCSystems_Tag when its path changes, and cleared and restored around each
    ''' tag-driven Checked update in SetFinalValues. After a runtime change of the checked path it
    ''' stays False, so writes are refused, until that tag's first update reaches SetFinalValues.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False

    Private m_TextTagPath As String = ""
    Private m_TextBadQualityText As String = "?????" 'Text when Bad Quality
    ''' <summary>
    ''' Passed to Double.ToString and Single.ToString, so it is a .NET numeric format string:
    ''' 3.14159 with "0.000" shows as 3.142.
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000" 'Text when Value is Float and Good Quality
    ''' <summary>
    ''' Shared by all eight integer types from SByte to ULong. "0" shows 42 as 42, while "000" would
    ''' show 042 and "0.00" would show 42.00.
    ''' </summary>
    Private m_TextFormatInteger As String = "0" 'Text when Value is Integer and Good Quality
    Private m_TextFormatBooleanTrue As String = "True" 'Text when Value is Boolean True and Good Quality
    Private m_TextFormatBooleanFalse As String = "False" 'Text when Value is Boolean False and Good Quality
    ''' <summary>
    ''' Composite format given to String.Format with the string value as argument {0}: "Level {0}"
    ''' with the value High gives "Level High". A placeholder such as {1}, or an unmatched brace,
    ''' makes String.Format throw, and SetFinalValues then shows m_TextBadQualityText.
    ''' </summary>
    Private m_TextFormatString As String = "{0}" 'Text when Value is String and Good Quality
    Private m_TextShowTimeStamp As Boolean 'Date and Time of value instead of value in Text property
    ''' <summary>
    ''' Custom DateTime format applied to the update's TimeStamp, giving month, day, year, then
    ''' 24-hour time with milliseconds. An invalid pattern throws inside a Try whose Catch is empty,
    ''' so Text keeps whatever it showed before.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff" 'Format of Date and Time of value instead of value in Text property

    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' Declared As Object although it only receives Color values, from its initializer and from the
    ''' Color-typed property setter. The property getter, the CType calls in SetFinalValues and
    ''' ShouldSerializeBackColorOPCSystemsTrue convert or compare the boxed value as a Color.
    ''' </summary>
    Private m_BackColorTrue As Object = Color.Lime ' True BackColor with Good Quality
    Private m_BackColorFalse As Object = Color.Red 'False BackColor with Good Quality
    ''' <summary>
    ''' Also painted by the V02 to V05 BackColor setters on a runtime path change, and by
    ''' SetFinalValues when the BackColor priority walk reaches a configured level whose cached
    ''' quality is bad.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = Color.Yellow 'BackColor when Quality is Bad

    Private m_EnabledTagPath As String = ""
    Private m_EnabledBadQualityEnabled As Boolean = True 'Enabled when Bad Quality
    Private m_EnabledOnTrue As Boolean = True 'Enabled when Value True with Good Quality

    Private m_ForeColorTagPath As String = ""
    Private m_ForeColorTrue As Object = Color.DarkGreen 'True ForeColor with Good Quality
    Private m_ForeColorFalse As Object = Color.DarkRed 'False ForeColor with Good Quality
    ''' <summary>
    ''' Shared by all five ForeColor levels: the V02 to V05 setters paint it on a runtime path
    ''' change, and the ForeColor priority walk uses it when it reaches a bad level.
    ''' </summary>
    Private m_ForeColorBadQualityColor As Object = Color.Gray 'ForeColor with Bad Quality

    Private m_ImageIndexTagPath As String = ""
    ''' <summary>
    ''' -1 is the ImageIndex value for no image. It is applied when the ImageIndex tag is changed at
    ''' runtime, reports bad quality, or its conversion throws.
    ''' </summary>
    Private m_ImageIndexBadQualityIndex As Integer = -1
    ''' <summary>
    ''' m_ImageIndexGain and m_ImageIndexOffset map a value to an index as Int(value * gain) +
    ''' offset. With gain 0.5 and offset 2, a value of 7 gives Int(3.5) + 2 = 5.
    ''' </summary>
    Private m_ImageIndexGain As Double = 1.0#
    Private m_ImageIndexOffset As Integer = 0

    Private m_Location_X_TagPath As String = ""
    ''' <summary>
    ''' Written to Left when the X tag is bad, fails to convert, or is changed at runtime. The gain
    ''' and offset below follow the same Int(value * gain) + offset rule as ImageIndex, in pixels.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    Private m_Location_X_Gain As Double = 1.0#
    Private m_Location_X_Offset As Integer = 0

    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1.0#
    Private m_Location_Y_Offset As Integer = 0

    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' 100 here and 16 for height below are the Width and Height forced when their tags are bad,
    ''' fail to convert, or are changed at runtime.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    Private m_Size_Width_Gain As Double = 1.0#
    Private m_Size_Width_Offset As Integer = 0

    Private m_Size_Height_TagPath As String = ""
    Private m_Size_Height_BadQualityHeight As Integer = 16
    Private m_Size_Height_Gain As Double = 1.0#
    Private m_Size_Height_Offset As Integer = 0

    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' The Tag group mirrors the Text group except that it has no string format: a good-quality
    ''' string value is copied into Tag unchanged.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????" 'Tag when Bad Quality
    Private m_TagFormatFloat As String = "0.000" 'Tag when Value is Float and Good Quality
    Private m_TagFormatInteger As String = "0" 'Tag when Value is Integer and Good Quality
    Private m_TagFormatBooleanTrue As String = "True" 'Tag when Value is Boolean True and Good Quality
    Private m_TagFormatBooleanFalse As String = "False" 'Tag when Value is Boolean False and Good Quality
    Private m_TagShowTimeStamp As Boolean 'Date and Time of value instead of value in Tag property
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff" 'Format of Date and Time of value instead of value in Tag property

    Private m_VisibleTagPath As String = ""
    Private m_VisibleBadQualityVisible As Boolean = True 'Visible when Bad Quality
    Private m_VisibleOnTrue As Boolean = True 'Visible when Value True with Good Quality

    ''' <summary>
    ''' V02 to V05 rank below the main BackColor tag. In SetFinalValues the highest-ranked
    ''' configured level that is bad or true decides the colour, and a true level uses only its own
    ''' ...True colour. There is no per-level False colour; the shared m_BackColorFalse applies when
    ''' all configured levels are good and false.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    Private m_BackColorV02True As Object = Color.Lime 'True BackColor with Good Quality
    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = Color.Lime 'True BackColor with Good Quality
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = Color.Lime 'True BackColor with Good Quality
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = Color.Lime 'True BackColor with Good Quality

    ''' <summary>
    ''' Last known value and quality of each BackColor level. They persist between callbacks because
    ''' each update carries one tag while the colour depends on all five. With the Boolean defaults,
    ''' a configured level that has not reported yet counts as bad quality.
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

    Private m_ForeColorV02TagPath As String = ""
    Private m_ForeColorV02True As Object = Color.DarkGreen 'True ForeColor with Good Quality
    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = Color.DarkGreen 'True ForeColor with Good Quality
    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = Color.DarkGreen 'True ForeColor with Good Quality
    Private m_ForeColorV05TagPath As String = ""
    Private m_ForeColorV05True As Object = Color.DarkGreen 'True ForeColor with Good Quality

    ''' <summary>
    ''' The same kind of cache for the five ForeColor levels, read by the ForeColor priority walk in
    ''' SetFinalValues. Each ForeColor _Tag setter resets its level's quality to False when the path
    ''' changes at runtime.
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
    ''' Signature shared by UpdateValues, SetValues and SetFinalValues: full tag path, boxed value,
    ''' quality flag where True means good, and the value's timestamp.
    ''' </summary>
    Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
    ''' <summary>
    ''' Bound to SetFinalValues and handed to Control.Invoke by SetValues, so the property changes
    ''' run on the thread that owns the control's handle.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues) ' Callback for Threads

    ''' <summary>
    ''' Handed to ModuleOPCSystems.AddControlGUID together with the path list and GUID; updates for
    ''' those paths come back into the control through it and reach UpdateValues.
    ''' </summary>
    Private ControlUpdateDelegate As New ModuleOPCSystems.DelegateControlUpdateValues(AddressOf UpdateValues) ' Callback for Controls Update

#End Region


#Region " Enumerated Types"

    ''' <summary>
    ''' One member per CLR type that SetFinalValues recognises in an incoming value. The numbers in
    ''' the comments beside SetFinalValues' typed locals are these members' ordinal values, from 0
    ''' for DoubleFloat to 11 for TextString.
    ''' </summary>
    Private Enum UpdateDataTypes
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

    ''' <summary>
    ''' Public choice of what WriteValue sends. It has one float kind and one integer kind, so the
    ''' written value is a Double, an Integer, a Boolean or a String.
    ''' </summary>
    Public Enum DataTypeTypes
        FloatNumber
        IntegerNumber
        LogicalDiscrete
        TextString
    End Enum

#End Region


#Region " Construction and Initialization"

    ''' <summary>
    ''' InitializeComponent runs before Init, so Init's StartRuntime sees any properties
    ''' InitializeComponent assigned. Init is also where the instance GUID is created, which
    ''' StartRuntime needs before it registers anything.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Init()

    End Sub

#End Region


#Region " Control Properties"

    ''' <summary>
    ''' Reports True whatever is assigned; the empty setter lets designer code that assigns the
    ''' property run without effect.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("SyncConnection property always enabled."), _
    DefaultValue(True)> _
  Public Property SyncConnection() As Boolean
        Get
            Return True ' always True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property 'SyncConnection

    ''' <summary>
    ''' A runtime path change presets Checked to the bad-quality value and closes the write gate
    ''' until the new tag's first update. Assigning the same path again skips both and only
    ''' re-registers. In the designer Checked is left alone, though the gate is still cleared on a
    ''' change.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Checked Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property CheckedOPCSystems_Tag() As String
        Get
            Return m_CheckedTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_CheckedTagPath Then
                ' Cleared before Checked is preset so WriteValue cannot write while the button
                ' shows a preset rather than a tag value; SetFinalValues reopens it after applying
                ' an update for this path.
                m_EnableSetValue = False
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ' With AutoCheck on, checking a RadioButton in code clears the other radio
                    ' buttons in the same container, so a True preset here can uncheck siblings.
                    Checked = m_CheckedBadQualityChecked ' Default Bad Quality to Checked Value
                End If
            End If
            m_CheckedTagPath = Value
            ' Re-registers the complete path list, not just this path. StartRuntime does nothing
            ' in the designer or before a GUID exists.
            StartRuntime()
        End Set
    End Property 'CheckedOPCSystems_Tag

    <Category("OPC Systems"), _
    Description("Checked when CheckedOPCSystems_Tag Quality is Bad"), _
    DefaultValue(True)> _
  Public Property CheckedOPCSystemsBadQualityChecked() As Boolean
        Get
            Return m_CheckedBadQualityChecked
        End Get
        Set(ByVal Value As Boolean)
            m_CheckedBadQualityChecked = Value
            StartRuntime()
        End Set
    End Property 'CheckedOPCSystemsBadQualityChecked

    ''' <summary>
    ''' When False the test is inverted: a good-quality zero, False or empty string checks the
    ''' button, and any non-zero number, True or non-empty string unchecks it.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Checked when CheckedOPCSystems_Tag is True.  Set to False to set Checked when CheckedOPCSystems_Tag is False."), _
    DefaultValue(True)> _
  Public Property CheckedOPCSystemsOnTrue() As Boolean
        Get
            Return m_CheckedOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_CheckedOnTrue = Value
            StartRuntime()
        End Set
    End Property 'CheckedOPCSystemsOnTrue

    ''' <summary>
    ''' Write-only binding: ListOfTagPaths does not include this path, so the StartRuntime call
    ''' below re-registers only the display paths.
    ''' </summary>
    <Category("OPC Systems"), _
    DefaultValue(""), _
    Description("OPC Systems Tag and Parameter to Set if SetValueOPCSystems is enabled when RadioButton Check State is Changed"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property SetValueOPCSystems_Tag() As String
        Get
            Return m_SetValueTagPath
        End Get
        Set(ByVal Value As String)
            m_SetValueTagPath = Value
            StartRuntime()
        End Set
    End Property 'SetValueOPCSystems_Tag

    ''' <summary>
    ''' No StartRuntime here because this flag does not change which paths are registered;
    ''' WriteValue reads it on each click or key release.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enable Setting Value of SetValueOPCSystems_Tag with Value on RadioButton Check State is Changed"), _
    DefaultValue(False)> _
   Public Property SetValueOPCSystems() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)
            m_SetValue = Value
        End Set
    End Property 'SetValueOPCSystems

    ''' <summary>
    ''' Designer serialisation hook for SetValueOPCSystemsDataType, which carries no DefaultValue
    ''' attribute; the value is persisted only when it differs from LogicalDiscrete.
    ''' </summary>
    Public Function ShouldSerializeSetValueOPCSystemsDataType() As Boolean
        Return (m_SetValueDataType <> DataTypeTypes.LogicalDiscrete)
    End Function 'ShouldSerializeSetValueOPCSystemsDataType

    ''' <summary>
    ''' Changing the data type does not re-register paths; it only changes which ...ValueChecked
    ''' property the next WriteValue reads.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Data Type to Write when SetValueOPCSystems is Enabled and RadioButton Check State is Changed")> _
   Public Property SetValueOPCSystemsDataType() As DataTypeTypes
        Get
            Return m_SetValueDataType
        End Get
        Set(ByVal Value As DataTypeTypes)
            m_SetValueDataType = Value
        End Set
    End Property 'SetValueOPCSystemsDataType

    ''' <summary>
    ''' Sent as a Double when the data type is FloatNumber and the button is checked.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Float Value to Write when RadioButton is Checked"), _
    DefaultValue(0.0#)> _
   Public Property SetValueOPCSystemsFloatValueChecked() As Double
        Get
            Return m_SetValueFloatValueChecked
        End Get
        Set(ByVal Value As Double)
            m_SetValueFloatValueChecked = Value
        End Set
    End Property 'SetValueOPCSystemsFloatValueChecked

    ''' <summary>
    ''' Sent as an Integer when the data type is IntegerNumber and the button is checked.
    ''' </summary>
    <Category("OPC Systems"), _
        Description("Integer Value to Write when RadioButton is Checked"), _
        DefaultValue(0)> _
    Public Property SetValueOPCSystemsIntegerValueChecked() As Integer
        Get
            Return m_SetValueIntegerValueChecked
        End Get
        Set(ByVal Value As Integer)
            m_SetValueIntegerValueChecked = Value
        End Set
    End Property 'SetValueOPCSystemsIntegerValueChecked

    ''' <summary>
    ''' Sent when the data type is LogicalDiscrete; with the default True, checking the button
    ''' writes True.
    ''' </summary>
    <Category("OPC Systems"), _
        Description("Discrete Value to Write when RadioButton is Checked"), _
        DefaultValue(True)> _
    Public Property SetValueOPCSystemsDiscreteValueChecked() As Boolean
        Get
            Return m_SetValueBooleanValueChecked
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueBooleanValueChecked = Value
        End Set
    End Property 'SetValueOPCSystemsDiscreteValueChecked

    ''' <summary>
    ''' Sent as it is when the data type is TextString; the empty default writes an empty string.
    ''' </summary>
    <Category("OPC Systems"), _
        Description("String Value to Write when RadioButton is Checked"), _
        DefaultValue("")> _
    Public Property SetValueOPCSystemsStringValueChecked() As String
        Get
            Return m_SetValueStringValueChecked
        End Get
        Set(ByVal Value As String)
            m_SetValueStringValueChecked = Value
        End Set
    End Property 'SetValueOPCSystemsStringValueChecked

    ''' <summary>
    ''' Switches WriteValue to the WriteTags overload that also carries operator-event description,
    ''' priority and group arrays.
    ''' </summary>
    <Category("OPC Systems"), _
        Description("Enable Operator Event"), _
        DefaultValue(False)> _
    Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueOperatorEvent = Value
        End Set
    End Property 'SetValueOperatorEvent

    <Category("OPC Systems"), _
        Description("Description for Operator Event"), _
        DefaultValue("")> _
    Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property 'SetValueOperatorEventDescription

    ''' <summary>
    ''' Like the description and group, the priority is copied into its own one-element array in
    ''' WriteValue, so one operator event accompanies the single written tag.
    ''' </summary>
    <Category("OPC Systems"), _
        Description("Priority for Operator Event"), _
        DefaultValue(0)> _
    Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property 'SetValueOperatorEventPriority

    <Category("OPC Systems"), _
        Description("Group Name for Operator Event"), _
        DefaultValue("Operator Events")> _
    Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property 'SetValueOperatorEventGroup

    ''' <summary>
    ''' A runtime path change shows m_TextBadQualityText until the first update arrives. The Text
    ''' format setters below each call StartRuntime as well, which re-sends the same list because
    ''' only _Tag properties change it.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Text Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_TextTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Text = m_TextBadQualityText ' Defaults Bad Quality to Text Value
                End If
            End If
            m_TextTagPath = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystems_Tag   

    ''' <summary>
    ''' Shown when an update has bad quality, a Nothing value or a value of an unrecognised type, or
    ''' when formatting throws.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality"), _
    DefaultValue("?????")> _
  Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TextBadQualityText = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystemsBadQualityText

    ''' <summary>
    ''' Numeric format for Double and Single values; a Single is formatted as a Single, not widened
    ''' first.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Text to display when TextOPCSystems_Tag value is a Float number"), _
    DefaultValue("0.000")> _
  Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystemsFormatFloat


    ''' <summary>
    ''' Shared by all integer widths; a pattern written for floats, such as "0.00", renders 42 as
    ''' 42.00.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Text to display when TextOPCSystems_Tag value is an Integer number"), _
    DefaultValue("0")> _
  Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystemsFormatInteger

    ''' <summary>
    ''' Shown verbatim for a good-quality Boolean True; no format is applied, and the False text
    ''' below works the same way.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Text to display when TextOPCSystems_Tag value is a Boolean and True"), _
    DefaultValue("True")> _
  Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystemsFormatBooleanTrue

    <Category("OPC Systems"), _
    Description("Text to display when TextOPCSystems_Tag value is a Boolean and False"), _
    DefaultValue("False")> _
  Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystemsFormatBooleanFalse

    ''' <summary>
    ''' A literal brace in the surrounding text must be doubled, as in "{{{0}}}", or String.Format
    ''' throws and the bad-quality text is shown instead.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text."), _
    DefaultValue("{0}")> _
  Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property 'TextOPCSystemsFormatString

    ''' <summary>
    ''' When True the timestamp is shown even for bad-quality updates, because SetFinalValues tests
    ''' this flag before Quality.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Show Date and Time of value instead of value in Text property"), _
    DefaultValue(False)> _
  Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property 'TextShowTimeStamp

    ''' <summary>
    ''' Applied by DateTime.ToString; an invalid pattern leaves Text unchanged instead of falling
    ''' back to the bad-quality text.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format of Date and Time of value when TextShowTimeStamp is set to True"), _
    DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
  Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property 'TextShowTimeStampFormat

    ''' <summary>
    ''' A runtime path change paints the bad-quality colour and marks level 1's cached quality bad,
    ''' so the priority walk treats this level as bad until the new tag reports.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for BackColor Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor ' Defaults Bad Quality to BackColor
                    ' Without this the walk would reuse the cached value and quality from the
                    ' previous path for the new one.
                    m_BackgroundTagV01Quality = False
                End If
            End If
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property 'BackColorOPCSystems_Tag
    ''' <summary>
    ''' Designer serialisation hook. Color.Equals compares the named-colour state as well as the
    ''' ARGB value, so a colour built from Lime's ARGB numbers still counts as different and is
    ''' persisted.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        Return (m_BackColorTrue.Equals(Color.Lime) = False)
    End Function 'ShouldSerializeBackColorOPCSystemsTrue

    ''' <summary>
    ''' Used when level 1 has good quality and a non-zero, True or non-empty value; it wins over
    ''' every lower level.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorOPCSystems_Tag value is True")> _
  Public Property BackColorOPCSystemsTrue() As Color
        Get
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As Color)
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property 'BackColorOPCSystemsTrue

    ''' <summary>
    ''' Persisted only when the colour is not Color.Red.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        Return (m_BackColorFalse.Equals(Color.Red) = False)
    End Function 'ShouldSerializeBackColorOPCSystemsFalse

    ''' <summary>
    ''' Used only when each configured BackColor level has good quality and a false value.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorOPCSystems_Tag value is False")> _
  Public Property BackColorOPCSystemsFalse() As Color
        Get
            Return m_BackColorFalse
        End Get
        Set(ByVal Value As Color)
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property 'BackColorOPCSystemsFalse

    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        Return (m_BackColorBadQualityColor.Equals(Color.Yellow) = False)
    End Function 'ShouldSerializeBackColorOPCSystemsBadQualityColor

    ''' <summary>
    ''' Used when the walk reaches a configured level whose cached quality is bad, and preset by
    ''' each BackColor _Tag setter on a runtime path change.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
  Public Property BackColorOPCSystemsBadQualityColor() As Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As Color)
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property 'BackColorOPCSystemsBadQualityColor

    ''' <summary>
    ''' A runtime path change sets Enabled to the bad-quality preset until the first update of the
    ''' new tag.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Enabled Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_EnabledTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Enabled = m_EnabledBadQualityEnabled ' Defaults Bad Quality to Enabled
                End If
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property 'EnabledOPCSystems_Tag

    ''' <summary>
    ''' Applied for bad quality, a Nothing value, an unrecognised value type, or an exception while
    ''' setting Enabled.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enabled when EnabledOPCSystems_Tag Quality is Bad"), _
    DefaultValue(True)> _
  Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property 'EnabledOPCSystemsBadQualityEnabled

    ''' <summary>
    ''' When False the mapping flips: a good-quality zero, False or empty string enables the button
    ''' and any other value disables it.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable RadioButton when EnabledOPCSystems_Tag is False."), _
    DefaultValue(True)> _
  Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property 'EnabledOPCSystemsOnTrue

    ''' <summary>
    ''' A runtime path change paints the bad-quality ForeColor and marks level 1 bad in the cache,
    ''' mirroring BackColorOPCSystems_Tag.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for ForeColor Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor ' Defaults Bad Quality to ForeColor
                    ' Without this reset the walk would reuse the previous path's cached quality
                    ' and value for level 1.
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property 'ForeColorOPCSystems_Tag
    ''' <summary>
    ''' Persisted only when not DarkGreen; V02 to V05 True colours use the same test.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        Return (m_ForeColorTrue.Equals(Color.DarkGreen) = False)
    End Function 'ShouldSerializeForeColorOPCSystemsTrue

    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
  Public Property ForeColorOPCSystemsTrue() As Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As Color)
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property 'ForeColorOPCSystemsTrue
    ''' <summary>
    ''' Persisted only when the colour is not Color.DarkRed.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        Return (m_ForeColorFalse.Equals(Color.DarkRed) = False)
    End Function 'ShouldSerializeForeColorOPCSystemsFalse

    ''' <summary>
    ''' Used only when each configured ForeColor level has good quality and a false value.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
  Public Property ForeColorOPCSystemsFalse() As Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As Color)
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property 'ForeColorOPCSystemsFalse

    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        Return (m_ForeColorBadQualityColor.Equals(Color.Gray) = False)
    End Function 'ShouldSerializeForeColorOPCSystemsBadQualityColor

    ''' <summary>
    ''' Persisted only when not Gray; used when the ForeColor walk stops at a bad level.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
  Public Property ForeColorOPCSystemsBadQualityColor() As Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As Color)
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property 'ForeColorOPCSystemsBadQualityColor

    ''' <summary>
    ''' Level 2 of the BackColor walk, consulted only when level 1 is unconfigured or good and
    ''' false. A runtime path change paints the shared bad-quality colour even if level 1 currently
    ''' shows its True colour; the next update of any BackColor tag recomputes the colour from the
    ''' cache.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV02TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor ' Defaults Bad Quality to BackColor
                    ' Marks level 2 bad so the walk stops here, if it gets this far, until the new
                    ' tag reports.
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property 'BackColorV02OPCSystems_Tag
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return (m_BackColorV02True.Equals(Color.Lime) = False)
    End Function 'ShouldSerializeBackColorV02OPCSystemsTrue

    ''' <summary>
    ''' There is no level-2 False colour: if level 2 is good and false, the walk moves on to level
    ''' 3.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property BackColorV02OPCSystemsTrue() As Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property 'BackColorV02OPCSystemsTrue

    ''' <summary>
    ''' Level 3, reached only when levels 1 and 2 are each unconfigured or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV03TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor ' Defaults Bad Quality to BackColor
                    ' Marks level 3 bad in the cache until the new path's first update.
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property 'BackColorV03OPCSystems_Tag
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        Return (m_BackColorV03True.Equals(Color.Lime) = False)
    End Function 'ShouldSerializeBackColorV03OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property BackColorV03OPCSystemsTrue() As Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property 'BackColorV03OPCSystemsTrue

    ''' <summary>
    ''' Level 4, with the same setter pattern as level 2 and its own cache flag.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV04TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor ' Defaults Bad Quality to BackColor
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property 'BackColorV04OPCSystems_Tag
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        Return (m_BackColorV04True.Equals(Color.Lime) = False)
    End Function 'ShouldSerializeBackColorV04OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property BackColorV04OPCSystemsTrue() As Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property 'BackColorV04OPCSystemsTrue

    ''' <summary>
    ''' Lowest BackColor level, reached only when levels 1 to 4 are each unconfigured or good and
    ''' false; if level 5 is also good and false, m_BackColorFalse is used.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV05TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor ' Defaults Bad Quality to BackColor
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property 'BackColorV05OPCSystems_Tag
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        Return (m_BackColorV05True.Equals(Color.Lime) = False)
    End Function 'ShouldSerializeBackColorV05OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property BackColorV05OPCSystemsTrue() As Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property 'BackColorV05OPCSystemsTrue

    ''' <summary>
    ''' Level 2 of the ForeColor walk, with the same rules as BackColorV02OPCSystems_Tag but against
    ''' the ForeColor cache and colours.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV02TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor ' Defaults Bad Quality to ForeColor
                    ' Marks ForeColor level 2 bad in the cache until the new tag reports.
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV02OPCSystems_Tag
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        Return (m_ForeColorV02True.Equals(Color.DarkGreen) = False)
    End Function 'ShouldSerializeForeColorV02OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV02OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV02OPCSystemsTrue

    ''' <summary>
    ''' ForeColor level 3, reached only when levels 1 and 2 are each unconfigured or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV03TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor ' Defaults Bad Quality to ForeColor
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV03OPCSystems_Tag
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        Return (m_ForeColorV03True.Equals(Color.DarkGreen) = False)
    End Function 'ShouldSerializeForeColorV03OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV03OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV03OPCSystemsTrue

    ''' <summary>
    ''' ForeColor level 4, consulted only when no higher level is bad or true.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV04TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor ' Defaults Bad Quality to ForeColor
                    m_ForeColorTagV04Quality = False
                End If
            End If
            m_ForeColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV04OPCSystems_Tag
    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        Return (m_ForeColorV04True.Equals(Color.DarkGreen) = False)
    End Function 'ShouldSerializeForeColorV04OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV04OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV04OPCSystemsTrue

    ''' <summary>
    ''' Lowest ForeColor level; if it is good and false as well, ForeColorOPCSystemsFalse is used.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV05TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor ' Defaults Bad Quality to ForeColor
                    m_ForeColorTagV05Quality = False
                End If
            End If
            m_ForeColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV05OPCSystems_Tag
    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        Return (m_ForeColorV05True.Equals(Color.DarkGreen) = False)
    End Function 'ShouldSerializeForeColorV05OPCSystemsTrue

    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV05OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property 'ForeColorV05OPCSystemsTrue

    ''' <summary>
    ''' A runtime path change applies the bad-quality index at once; the index selects an image from
    ''' the button's ImageList.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for ImageIndex Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ImageIndexOPCSystems_Tag() As String
        Get
            Return m_ImageIndexTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ImageIndexTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    ImageIndex = m_ImageIndexBadQualityIndex ' Defaults Bad Quality to ImageIndex
                End If
            End If
            m_ImageIndexTagPath = Value
            StartRuntime()
        End Set
    End Property 'ImageIndexOPCSystems_Tag

    ''' <summary>
    ''' -1 clears the image; ImageIndex rejects values below -1, so such a bad-quality index makes
    ''' this setter's StartRuntime caller path unaffected but the ImageIndex assignment itself
    ''' throw.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ImageIndex when ImageIndexOPCSystems_TagPath Quality is Bad"), _
    DefaultValue(-1)> _
  Public Property ImageIndexOPCSystemsBadQualityIndex() As Integer
        Get
            Return m_ImageIndexBadQualityIndex
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndexBadQualityIndex = Value
            StartRuntime()
        End Set
    End Property 'ImageIndexOPCSystemsBadQualityIndex

    ''' <summary>
    ''' Example: a value of 12.9 with gain 2 and offset -1 gives Int(25.8) - 1 = 24. Int rounds
    ''' down, so -2.5 with gain 1 gives -3, not -2.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to ImageIndexOPCSystems_TagPath for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0#)> _
  Public Property ImageIndexOPCSystemsGain() As Double
        Get
            Return m_ImageIndexGain
        End Get
        Set(ByVal Value As Double)
            m_ImageIndexGain = Value
            StartRuntime()
        End Set
    End Property 'ImageIndexOPCSystemsGain

    ''' <summary>
    ''' Added after Int, so the offset is never scaled by the gain.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Offset Added to ImageIndexOPCSystems_Tag for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
  Public Property ImageIndexOPCSystemsOffset() As Integer
        Get
            Return m_ImageIndexOffset
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndexOffset = Value
            StartRuntime()
        End Set
    End Property 'ImageIndexOPCSystemsOffset

    ''' <summary>
    ''' Location.X is written through Left, so only the horizontal position moves; a runtime path
    ''' change jumps the control to the bad-quality X at once.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Location.X Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_X_TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Left = m_Location_X_BadQualityPosition ' Defaults Bad Quality to X Location
                End If
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property 'Location_X_OPCSystems_Tag

    ''' <summary>
    ''' The default 0 puts the control at the container's left edge whenever this position is
    ''' applied.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(0)> _
  Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property 'Location_X_OPCSystemsBadQualityPosition

    ''' <summary>
    ''' Example: a value of 37.6 with gain 4 and offset 10 gives Int(150.4) + 10 = 160 pixels.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0#)> _
  Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property 'Location_X_OPCSystemsGain

    ''' <summary>
    ''' Offset in pixels, added after rounding down.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
  Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property 'Location_X_OPCSystemsOffset

    ''' <summary>
    ''' Written through Top; the same rules apply as for the X binding.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Location.Y Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_Y_TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Top = m_Location_Y_BadQualityPosition ' Defaults Bad Quality to Y Location
                End If
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property 'Location_Y_OPCSystems_Tag

    ''' <summary>
    ''' The default 0 puts the control at the container's top edge whenever this position is
    ''' applied.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(0)> _
  Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property 'Location_Y_OPCSystemsBadQualityPosition

    ''' <summary>
    ''' Example: a value of -3 with gain 10 and offset 50 gives Int(-30.0) + 50 = 20.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0#)> _
  Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property 'Location_Y_OPCSystemsGain

    <Category("OPC Systems"), _
    Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
  Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property 'Location_Y_OPCSystemsOffset

    ''' <summary>
    ''' Written through Width; a runtime path change snaps the width to the bad-quality width.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Size Width Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Width_TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Width = m_Size_Width_BadQualityWidth ' Defaults Bad Quality to Width
                End If
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property 'Size_Width_OPCSystems_Tag

    ''' <summary>
    ''' Applied on bad quality, a failed conversion, or a runtime path change.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Width when Size_Width_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(100)> _
  Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property 'Size_Width_OPCSystemsBadQualityWidth

    ''' <summary>
    ''' Example: a value of 0.75 with gain 200 and offset 0 gives a width of Int(150.0) = 150.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0#)> _
  Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property 'Size_Width_OPCSystemsGain

    <Category("OPC Systems"), _
    Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
  Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property 'Size_Width_OPCSystemsOffset

    ''' <summary>
    ''' Written through Height, with the same rules as the Width binding.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Size Height Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Height_TagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Height = m_Size_Height_BadQualityHeight ' Defaults Bad Quality to Height
                End If
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property 'Size_Height_OPCSystems_Tag

    ''' <summary>
    ''' Applied on bad quality, a failed conversion, or a runtime path change.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Height when Size_Height_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(16)> _
  Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property 'Size_Height_OPCSystemsBadQualityHeight

    ''' <summary>
    ''' Example: a Boolean True with gain 20 and offset 4 becomes 1 first, giving Int(20.0) + 4 =
    ''' 24.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0#)> _
  Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property 'Size_Height_OPCSystemsGain

    <Category("OPC Systems"), _
    Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
  Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property 'Size_Height_OPCSystemsOffset

    ''' <summary>
    ''' Drives the control's Tag, an Object, with a string; a runtime path change stores
    ''' m_TagBadQualityText there.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Tag Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_TagTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Tag = m_TagBadQualityText ' Defaults Bad Quality to Tag
                End If
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property 'TagOPCSystems_Tag   

    ''' <summary>
    ''' Stored in Tag on bad quality, an unrecognised value, or when a format call throws.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality"), _
    DefaultValue("?????")> _
  Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property 'TagOPCSystemsBadQualityText

    ''' <summary>
    ''' Numeric format for Double and Single values written to Tag, used the same way as the Text
    ''' float format.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Tag to display when TagOPCSystems_Tag value is a Float number"), _
    DefaultValue("0.000")> _
  Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property 'TagOPCSystemsFormatFloat


    <Category("OPC Systems"), _
    Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number"), _
    DefaultValue("0")> _
  Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property 'TagOPCSystemsFormatInteger

    ''' <summary>
    ''' Stored verbatim in Tag for a good-quality True; the False text below works the same way.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True"), _
    DefaultValue("True")> _
  Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property 'TagOPCSystemsFormatBooleanTrue

    <Category("OPC Systems"), _
    Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False"), _
    DefaultValue("False")> _
  Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property 'TagOPCSystemsFormatBooleanFalse

    ''' <summary>
    ''' When True the timestamp replaces the value in Tag even for bad-quality updates.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Show Date and Time of value instead of value in Tag property"), _
    DefaultValue(False)> _
  Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property 'TagShowTimeStamp

    <Category("OPC Systems"), _
    Description("Format of Date and Time of value when TagShowTimeStamp is set to True"), _
    DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
  Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property 'TagShowTimeStampFormat

    ''' <summary>
    ''' A runtime path change applies the bad-quality visibility at once, so with
    ''' VisibleOPCSystemsBadQualityVisible False the control disappears until the new tag reports.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("OPC Systems Tag and Parameter for Visible Property"), _
    DefaultValue(""), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_VisibleTagPath Then
                'Else It may already be a connected Tag
                If Not IsDesignerHosted() Then
                    Visible = m_VisibleBadQualityVisible ' Defaults Bad Quality to Visible
                End If
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property 'VisibleOPCSystems_Tag

    ''' <summary>
    ''' Applied for bad quality, an unrecognised value type, or an exception while setting Visible.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Visible when VisibleOPCSystems_Tag Quality is Bad"), _
    DefaultValue(True)> _
  Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property 'VisibleOPCSystemsBadQualityVisible

    ''' <summary>
    ''' When False the mapping flips: a good-quality zero, False or empty string shows the control
    ''' and any other value hides it.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show RadioButton when VisibleOPCSystems_Tag is False."), _
    DefaultValue(True)> _
  Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property 'VisibleOPCSystemsOnTrue

#End Region


#Region " Methods"

    ''' <summary>
    ''' Gives the instance a GUID if it has none and opens the write gate before the first
    ''' StartRuntime; the constructor is its caller.
    ''' </summary>
    Private Sub Init()

        ' CreateNewGUID runs only while the GUID is empty, so a repeated Init keeps the existing
        ' identity.
        If m_InstanceGUID = "" Then CreateNewGUID() ' Create a New GUID if we do not have one yet

        ' Opens the gate read by WriteValue; the Checked path setter and SetFinalValues close it
        ' later.
        m_EnableSetValue = True

        ' Registers whatever paths are set at this point; the _Tag setters call StartRuntime again
        ' as paths are added.
        StartRuntime()

    End Sub 'Init

    ''' <summary>
    ''' Registers this control's complete path list with ModuleOPCSystems under its GUID and marks
    ''' it live. Setters call it after property changes, so AddControlGUID receives the full list
    ''' each time rather than only the changed path.
    ''' </summary>
    Private Sub StartRuntime()

        ' Nothing is registered while designing, so controls hosted in a designer receive no tag
        ' updates.
        If IsDesignerHosted() Then Exit Sub

        ' Guards calls made before Init has created the GUID.
        If m_InstanceGUID = "" Then Exit Sub ' No GUID Set Yet, Exit

        ' The array can hold the same path more than once when one tag drives several properties;
        ' ListOfTagPaths removes no duplicates.
        Dim Tags() As String = ListOfTagPaths() 'Get Array of All Tags

        ' With no bound paths nothing is registered and m_InRuntime keeps its current value.
        If Tags.GetLength(0) > 0 Then ' We have Tags Connected

            ' Updates for these paths come back through ControlUpdateDelegate, that is
            ' UpdateValues.
            ModuleOPCSystems.AddControlGUID(Tags, m_InstanceGUID, ControlUpdateDelegate) ' Add the Tags to the OPCSystemsModule Collection

            m_InRuntime = True ' In Runtime Mode, Execute Update Events and Remove GUID when Disposed

        End If 'We have Tags Connected

    End Sub ' StartRuntime

    ''' <summary>
    ''' Thin wrapper so the setters and StartRuntime share the cached answer of IsInDesignMode.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function


#Region " Design Mode Detection"

    ''' <summary>
    ''' Cache for IsInDesignMode: the first successful check stores its answer in m_InDesignMode and
    ''' sets this flag, and later calls return the stored answer.
    ''' </summary>
    Dim m_DesignModeHasBeenChecked As Boolean = False
    Dim m_InDesignMode As Boolean = False

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''  Gets a value that indicates whether the control is currently in design
    '''  mode, based on the LicenseManager usage mode.
    ''' </summary>
    ''' <value>True if the control is currently in design mode; otherwise, False.</value>
    '''-----------------------------------------------------------------------------
    Friend Function IsInDesignMode() As Boolean
        ' Check the usage mode once and remember the result
        If (Not m_DesignModeHasBeenChecked) Then
            ' If reading LicenseManager.UsageMode throws, the call reports design mode without
            ' setting the cache flag, so the next call tries again; reporting True keeps
            ' StartRuntime from registering in that case.
            Try
                ' Designtime is reported while a visual designer creates the control; any other
                ' mode counts as runtime.
                If (System.ComponentModel.LicenseManager.UsageMode = LicenseUsageMode.Designtime) Then
                    m_InDesignMode = True
                Else
                    m_InDesignMode = False
                End If
            Catch
                Return True
            End Try
            m_DesignModeHasBeenChecked = True
        End If
        Return m_InDesignMode
    End Function 'IsInDesignMode

#End Region

    ''' <summary>
    ''' Builds an identity string from 16 random bytes: RNGCryptoServiceProvider fills the buffer,
    ''' Guid's byte-array constructor wraps it, and ToString gives the 36-character hyphenated hex
    ''' form.
    ''' </summary>
    Private Sub CreateNewGUID()

        Dim NewGUID As Guid 'Create a New GUID for this instance of a control
        Dim RNGCrypto As New System.Security.Cryptography.RNGCryptoServiceProvider
        ' Bytes(15) declares indices 0 to 15, the 16 bytes the Guid constructor requires; any
        ' other length makes that constructor throw.
        Dim Bytes(15) As Byte
        RNGCrypto.GetBytes(Bytes) 'Create a new 16 byte array filled with a cryptographically strong sequence of random values
        ' The provider is needed for this one call only, so it is disposed right away.
        RNGCrypto.Dispose()
        NewGUID = New Guid(Bytes) 'Create a new GUID based on the 16 random Bytes
        ' Setting this makes the next StartRuntime able to register paths.
        m_InstanceGUID = NewGUID.ToString 'Set the Instance Variable "m_InstanceGUID" to the RNGCrypt Random Bytes converted to a String

    End Sub 'CreateNewGUID

    ''' <summary>
    ''' Entry point the module calls through ControlUpdateDelegate, possibly from a worker thread.
    ''' It hands the update to SetValues for marshalling.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

        ' m_InRuntime is only set after a successful registration, so callbacks that arrive before
        ' that are dropped here.
        If Not m_InRuntime Then Exit Sub ' Control Disposed, Done with Update Callback

        SetValues(FullTagPath, Value, Quality, TimeStamp) ' Perform the Update on the Control's Thread

    End Sub 'UpdateValues

    ''' <summary>
    ''' Marshals one update to the UI thread with Control.Invoke, which blocks the calling thread
    ''' until SetFinalValues returns. If Invoke throws, because the handle is gone or not yet
    ''' created or because SetFinalValues itself threw, the path is passed to
    ''' ModuleOPCSystems.AddRefreshTag and this update is dropped.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

        Try

            ' Arguments are boxed into an array in the order the SetValuesCallback signature
            ' declares.
            Me.Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})

        Catch ex As Exception
            'Probably Control Disposed while Updating, Done with Update Callback
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
        End Try

    End Sub 'SetValues

    ''' <summary>
    ''' Applies one tag update to each property bound to FullTagPath. First the boxed value is
    ''' sorted into one typed local and its UpdateDataTypes member; Nothing or an unrecognised type
    ''' turns Quality off. Then each binding compares its own path with FullTagPath, so one tag
    ''' bound to several properties updates them all in one pass. Direct properties are set at once;
    ''' ForeColor and BackColor update their caches and re-run the priority walk. Checked is handled
    ''' last, with the write gate closed.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        'Set the Final Values in this Thread
        'Lookup Tags from FullTagPath and Set Value if Found

        'Get Value DataType and Value
        Dim DataType As UpdateDataTypes
        ' One typed local per recognised type; only the one matching DataType is assigned, and the
        ' others keep their defaults and are not read for this update.
        Dim BooleanValue As Boolean '10 LogicalDiscrete
        Dim ByteValue As Byte '3
        Dim DoubleValue As Double '0 DoubleFloat
        Dim ShortValue As Short '4
        Dim IntegerValue As Integer '6 IntegerNumber
        Dim LongValue As Long '8
        Dim SByteValue As SByte '2
        Dim SingleValue As Single '1
        Dim StringValue As String '11 TextString
        Dim UShortValue As UShort '5
        Dim UIntegerValue As UInt32 '7
        Dim ULongValue As UInt64 '9

        ' Check for Good Quality Value
        If Quality Then

            ' Checked only for good quality; a bad-quality update leaves DataType at its default,
            ' and each binding takes its bad-quality branch without reading it.
            If Value Is Nothing Then
                ' Quality is ByVal, so turning it off affects only this call: a good-quality
                ' Nothing is then treated as bad by every binding below.
                Quality = False
            Else

                ' Get Type of Value
                Select Case Value.GetType

                    ' Select Case on GetType matches the exact runtime type, so a Decimal, Char,
                    ' DateTime, enum or array value falls through to Case Else.
                    Case GetType(Double)
                        DataType = UpdateDataTypes.DoubleFloat
                        DoubleValue = CType(Value, Double)


                    Case GetType(Integer)
                        DataType = UpdateDataTypes.IntegerNumber
                        IntegerValue = CType(Value, Integer)

                    Case GetType(Boolean)
                        DataType = UpdateDataTypes.LogicalDiscrete
                        BooleanValue = CType(Value, Boolean)

                    Case GetType(String)
                        DataType = UpdateDataTypes.TextString
                        StringValue = CType(Value, String)

                    Case GetType(Long)
                        DataType = UpdateDataTypes.LongInteger
                        LongValue = CType(Value, Long)

                    Case GetType(ULong)
                        DataType = UpdateDataTypes.ULongInteger
                        ULongValue = CType(Value, ULong)

                    Case GetType(UInteger)
                        DataType = UpdateDataTypes.UIntegerNumber
                        UIntegerValue = CType(Value, UInteger)

                    Case GetType(Short)
                        DataType = UpdateDataTypes.ShortInteger
                        ShortValue = CType(Value, Short)

                    Case GetType(UShort)
                        DataType = UpdateDataTypes.UShortInteger
                        UShortValue = CType(Value, UShort)

                    Case GetType(SByte)
                        DataType = UpdateDataTypes.SByteInteger
                        SByteValue = CType(Value, SByte)

                    Case GetType(Byte)
                        DataType = UpdateDataTypes.ByteInteger
                        ByteValue = CType(Value, Byte)

                    Case GetType(Single)
                        DataType = UpdateDataTypes.SingleFloat
                        SingleValue = CType(Value, Single)

                    ' An unrecognised type is treated as bad quality, so Text shows the
                    ' bad-quality text rather than the object's ToString.
                    Case Else
                        Quality = False

                End Select

            End If

        End If 'Quality Good

        'Get each of the Control Properties Tags
        'For each of the Value, Quality and Tag match,
        'Use DataType to determine proper Value format
        Dim Match_BackColor As Boolean
        ' Match_BackColor and Match_ForeColor record whether this update belongs to any of the
        ' five colour levels, so each priority walk and colour assignment runs only for relevant
        ' updates.
        Dim Match_ForeColor As Boolean

        ' Determine Form Values 

        ' TextOPCSystems_Tag
        If m_TextTagPath = FullTagPath Then
            ' The timestamp option is tested before Quality, so with TextShowTimeStamp on, a
            ' bad-quality update still shows its timestamp and never the bad-quality text.
            If m_TextShowTimeStamp Then
                Try
                    ' An invalid format makes ToString throw; the empty Catch leaves Text as it
                    ' was.
                    Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch
                End Try
            ElseIf Quality Then
                ' Examples: a Double 3.14159 with "0.000" shows 3.142; a Boolean False shows the
                ' False text verbatim; an Integer 42 with "0" shows 42.
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            Text = DoubleValue.ToString(m_TextFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            Text = IntegerValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                Text = m_TextFormatBooleanTrue
                            Else
                                Text = m_TextFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' The string value is the only format argument {0}; the format string
                            ' must be valid .NET composite formatting.
                            Text = String.Format(m_TextFormatString, StringValue)
                        Case UpdateDataTypes.LongInteger
                            Text = LongValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            Text = ULongValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Text = UIntegerValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Text = ShortValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Text = UShortValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Text = SByteValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Text = ByteValue.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            Text = SingleValue.ToString(m_TextFormatFloat)
                    End Select
                Catch ex As Exception
                    ' Any exception while formatting shows the bad-quality text, the same as a
                    ' bad-quality update.
                    Text = m_TextBadQualityText
                End Try
            Else
                ' Covers bad quality from the source, a Nothing value and an unrecognised type.
                Text = m_TextBadQualityText
            End If
        End If ' End TextOPCSystems_Tag


        ' EnabledOPCSystems_Tag
        If m_EnabledTagPath = FullTagPath Then
            ' Truth test shared by Enabled, Visible, Checked and the colour caches: a number is
            ' true when non-zero, a Boolean as it is, and a string when non-empty, so the strings
            ' "0" and "False" count as true. A Double NaN compares unequal to 0.0 and counts as
            ' true, while -0.0 counts as false.
            If Quality Then
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example with EnabledOPCSystemsOnTrue False: a value of 5 gives
                            ' Enabled = False and a value of 0 gives Enabled = True.
                            If DoubleValue <> 0.0# Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' Any non-empty string, even one holding "0", counts as true here.
                            If StringValue <> "" Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' Reached only if setting Enabled throws; bad-quality updates take the Else
                    ' below.
                    Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                Enabled = m_EnabledBadQualityEnabled
            End If
        End If ' End EnabledOPCSystems_Tag


        'ForeColorOPCSystems_Tag
        Match_ForeColor = False 'No Value of ForeColorOPCSystems_Tag or ForeColorV02 ... ForeColorV05 _Tag

        'ForeColorOPCSystems_Tag
        If m_ForeColorTagPath = FullTagPath Then
            ' Set on any match with a ForeColor level, bad quality included, because a level
            ' turning bad must also repaint.
            Match_ForeColor = True
            If Quality Then
                ' Quality is marked good before the value is classified; if classification throws,
                ' the Catch marks it bad again.
                m_ForeColorTagV01Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_ForeColorTagV01Value = True '1 Get ForeColor
                            Else
                                m_ForeColorTagV01Value = False '2 Get ForeColor
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' The empty string is the only false string; whitespace counts as
                            ' true.
                            If StringValue <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV01Quality = False ' Bad Quality
                End Try
            Else
                ' Bad quality keeps the previous value in the cache, but the walk does not read a
                ' level's value while its quality is bad.
                m_ForeColorTagV01Quality = False ' Bad Quality
            End If
        End If '(End ForeColorOPCSystems_Tag)


        'ForeColorV02OPCSystems_Tag
        If m_ForeColorV02TagPath = FullTagPath Then
            ' If one tag is bound to several ForeColor levels, each of them records the same value
            ' and quality from this update.
            Match_ForeColor = True
            If Quality Then
                m_ForeColorTagV02Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV02Quality = False ' Bad Quality
                End Try

            Else
                m_ForeColorTagV02Quality = False ' Bad Quality
            End If
        End If '(End ForeColorV02OPCSystems_Tag)


        'ForeColorV03OPCSystems_Tag
        If m_ForeColorV03TagPath = FullTagPath Then
            ' Level 3 is cached even when a higher level currently decides the colour, so it is
            ' ready if that level later turns good and false.
            Match_ForeColor = True
            If Quality Then
                m_ForeColorTagV03Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV03Quality = False ' Bad Quality
                End Try

            Else
                m_ForeColorTagV03Quality = False ' Bad Quality
            End If
        End If '(End ForeColorV03OPCSystems_Tag)


        'ForeColorV04OPCSystems_Tag
        If m_ForeColorV04TagPath = FullTagPath Then
            ' Level 4 follows the same caching rule; the walk decides later whether it is
            ' consulted.
            Match_ForeColor = True
            If Quality Then
                m_ForeColorTagV04Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV04Quality = False ' Bad Quality
                End Try

            Else
                m_ForeColorTagV04Quality = False ' Bad Quality
            End If
        End If '(End ForeColorV04OPCSystems_Tag)


        'ForeColorV05OPCSystems_Tag
        If m_ForeColorV05TagPath = FullTagPath Then
            ' Level 5 is the last cached level before the ForeColor walk.
            Match_ForeColor = True
            If Quality Then
                m_ForeColorTagV05Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV05Quality = False ' Bad Quality
                End Try

            Else
                m_ForeColorTagV05Quality = False ' Bad Quality
            End If
        End If '(End ForeColorV05OPCSystems_Tag)

        ' Priority walk over the cached ForeColor levels, highest first. A configured level
        ' (non-empty path) is examined only while no earlier level was bad or true. The first bad
        ' level forces the bad-quality colour, the first true level supplies its own True colour,
        ' and if each configured level is good and false the False colour is used. Example: level
        ' 1 good and false, level 2 bad, level 3 good and true gives the bad-quality colour, since
        ' the walk stops at level 2.
        If Match_ForeColor Then
            ' Set ForeColor
            Dim ForeColorBadQuality As Boolean = False '0 Get ForeColor
            Dim ForeColorV01 As Boolean = False '1 Get ForeColor .. If Value is True set ForeColorTrue
            Dim ForeColorV02 As Boolean = False
            Dim ForeColorV03 As Boolean = False
            Dim ForeColorV04 As Boolean = False
            Dim ForeColorV05 As Boolean = False

            '1 Get Values  
            If (m_ForeColorTagPath <> "") Then
                ' Level 1 sets ForeColorV01 only on a true value; a good false value leaves both
                ' flags off so the walk continues to level 2.
                If m_ForeColorTagV01Quality Then '1 Get ForeColor
                    If m_ForeColorTagV01Value Then
                        ForeColorV01 = True
                    End If
                Else
                    ForeColorBadQuality = True '0 Get ForeColor
                End If
            End If '(End ForeColorOPCSystems_Tag)

            ' The nesting carries the stop rule: each deeper block runs only if the levels above
            ' were unconfigured or good and false.
            If Not (ForeColorBadQuality) And Not (ForeColorV01) Then
                If (m_ForeColorV02TagPath <> "") Then
                    If m_ForeColorTagV02Quality Then
                        If m_ForeColorTagV02Value Then
                            ForeColorV02 = True
                        End If
                    Else
                        ForeColorBadQuality = True
                    End If
                End If '(End ForeColorV02OPCSystems_Tag)

                ' Example: level 1 unconfigured and level 2 good and true sets ForeColorV02, and
                ' levels 3 to 5 are not examined.
                If Not (ForeColorBadQuality) And Not (ForeColorV02) Then
                    If (m_ForeColorV03TagPath <> "") Then
                        If m_ForeColorTagV03Quality Then
                            If m_ForeColorTagV03Value Then
                                ForeColorV03 = True
                            End If
                        Else
                            ForeColorBadQuality = True
                        End If
                    End If '(End ForeColorV03OPCSystems_Tag)

                    ' Level 4 is examined only if levels 1 to 3 left both the bad flag and their
                    ' own flags off.
                    If Not (ForeColorBadQuality) And Not (ForeColorV03) Then
                        If (m_ForeColorV04TagPath <> "") Then
                            If m_ForeColorTagV04Quality Then
                                If m_ForeColorTagV04Value Then
                                    ForeColorV04 = True
                                End If
                            Else
                                ForeColorBadQuality = True
                            End If
                        End If '(End ForeColorV04OPCSystems_Tag)

                        ' Level 5 is examined only after levels 1 to 4 were each unconfigured or
                        ' good and false.
                        If Not (ForeColorBadQuality) And Not (ForeColorV04) Then
                            If (m_ForeColorV05TagPath <> "") Then
                                If m_ForeColorTagV05Quality Then
                                    If m_ForeColorTagV05Value Then
                                        ForeColorV05 = True
                                    End If
                                Else
                                    ForeColorBadQuality = True
                                End If
                            End If '(End ForeColorV05OPCSystems_Tag)
                        End If
                    End If
                End If
            End If

            '2 Set ForeColor
            If ForeColorBadQuality Then
                ' The walk sets at most one flag, so this chain picks that level's colour, or the
                ' False colour when none is set; CType unboxes the Object fields into Color.
                ForeColor = CType(m_ForeColorBadQualityColor, Color)
            ElseIf ForeColorV01 Then
                ForeColor = CType(m_ForeColorTrue, Color)
            ElseIf ForeColorV02 Then
                ForeColor = CType(m_ForeColorV02True, Color)
            ElseIf ForeColorV03 Then
                ForeColor = CType(m_ForeColorV03True, Color)
            ElseIf ForeColorV04 Then
                ForeColor = CType(m_ForeColorV04True, Color)
            ElseIf ForeColorV05 Then
                ForeColor = CType(m_ForeColorV05True, Color)
            Else
                ' Reached when each configured level is good and false, including the case where
                ' the only configured level is good and false.
                ForeColor = CType(m_ForeColorFalse, Color)
            End If
            '(End set ForeColor)

        End If '(End SetForeColor)

        'End ForeColorOPCSystems_Tag Values


        'BackColorOPCSystems_Tag
        Match_BackColor = False 'No Value of BackColorOPCSystems_Tag or BackColorV02 ... BackColorV05 _Tag

        'BackColorOPCSystems_Tag
        If m_BackColorTagPath = FullTagPath Then
            ' BackColor mirrors the ForeColor logic with its own caches and colours; the two
            ' chains are independent, so one tag can sit at different levels in each.
            Match_BackColor = True
            If Quality Then
                ' Marked good first; the Catch below reverts it if classifying the value throws.
                m_BackgroundTagV01Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_BackgroundTagV01Value = True '1 Get BackColor
                            Else
                                m_BackgroundTagV01Value = False '2 Get BackColor
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A throw while classifying leaves the previous value cached but marks the
                    ' level bad, so the walk uses the bad-quality colour if it reaches this level.
                    m_BackgroundTagV01Quality = False ' Bad Quality
                End Try
            Else
                m_BackgroundTagV01Quality = False ' Bad Quality
            End If
        End If '(End BackColorOPCSystems_Tag)


        'BackColorV02OPCSystems_Tag
        If m_BackColorV02TagPath = FullTagPath Then
            ' Level 2 is cached whenever its tag reports, whatever levels above it currently hold.
            Match_BackColor = True
            If Quality Then
                m_BackgroundTagV02Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV02Quality = False ' Bad Quality
                End Try
            Else
                m_BackgroundTagV02Quality = False ' Bad Quality
            End If
        End If '(End BackColorV02OPCSystems_Tag)


        'BackColorV03OPCSystems_Tag
        If m_BackColorV03TagPath = FullTagPath Then
            ' Level 3 cache update; the walk below decides whether it is consulted.
            Match_BackColor = True
            If Quality Then
                m_BackgroundTagV03Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV03Quality = False ' Bad Quality
                End Try
            Else
                m_BackgroundTagV03Quality = False ' Bad Quality
            End If
        End If '(End BackColorV03OPCSystems_Tag)

        'BackColorV04OPCSystems_Tag
        If m_BackColorV04TagPath = FullTagPath Then
            ' Level 4 cache update, independent of the other levels.
            Match_BackColor = True
            If Quality Then
                m_BackgroundTagV04Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV04Quality = False ' Bad Quality
                End Try
            Else
                m_BackgroundTagV04Quality = False ' Bad Quality
            End If
        End If '(End BackColorV04OPCSystems_Tag)

        'BackColorV05OPCSystems_Tag
        If m_BackColorV05TagPath = FullTagPath Then
            ' Level 5 cache update, the last before the BackColor walk.
            Match_BackColor = True
            If Quality Then
                m_BackgroundTagV05Quality = True ' Good Quality
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV05Quality = False ' Bad Quality
                End Try
            Else
                m_BackgroundTagV05Quality = False ' Bad Quality
            End If
        End If '(End BackColorV05OPCSystems_Tag)

        ' Same priority walk as ForeColor, over the BackColor caches. Example: level 1 good and
        ' false, level 2 unconfigured, level 3 good and true, level 4 bad gives
        ' BackColorV03OPCSystemsTrue, because the walk stops at level 3 before it sees level 4.
        If Match_BackColor Then
            ' Set BackColor
            Dim BackColorBadQuality As Boolean = False '0 Get BackColor
            Dim BackColorV01 As Boolean = False '1 Get BackColor .. If Value is True set BackColorTrue
            Dim BackColorV02 As Boolean = False
            Dim BackColorV03 As Boolean = False
            Dim BackColorV04 As Boolean = False
            Dim BackColorV05 As Boolean = False

            '1 Get Values  
            If (m_BackColorTagPath <> "") Then
                ' A configured level 1 that has not reported since its path was set counts as bad
                ' here, because its quality flag is False.
                If m_BackgroundTagV01Quality Then '1 Get BackColor
                    If m_BackgroundTagV01Value Then
                        BackColorV01 = True
                    End If
                Else
                    BackColorBadQuality = True '0 Get BackColor
                End If
            End If '(End BackColorOPCSystems_Tag)

            ' Levels below run only while nothing above was bad or true.
            If Not (BackColorBadQuality) And Not (BackColorV01) Then
                If (m_BackColorV02TagPath <> "") Then
                    If m_BackgroundTagV02Quality Then
                        If m_BackgroundTagV02Value Then
                            BackColorV02 = True
                        End If
                    Else
                        BackColorBadQuality = True
                    End If
                End If '(End BackColorV02OPCSystems_Tag)

                If Not (BackColorBadQuality) And Not (BackColorV02) Then
                    If (m_BackColorV03TagPath <> "") Then
                        If m_BackgroundTagV03Quality Then
                            If m_BackgroundTagV03Value Then
                                BackColorV03 = True
                            End If
                        Else
                            BackColorBadQuality = True
                        End If
                    End If '(End BackColorV03OPCSystems_Tag)

                    If Not (BackColorBadQuality) And Not (BackColorV03) Then
                        If (m_BackColorV04TagPath <> "") Then
                            If m_BackgroundTagV04Quality Then
                                If m_BackgroundTagV04Value Then
                                    BackColorV04 = True
                                End If
                            Else
                                BackColorBadQuality = True
                            End If
                        End If '(End BackColorV04OPCSystems_Tag)

                        If Not (BackColorBadQuality) And Not (BackColorV04) Then
                            If (m_BackColorV05TagPath <> "") Then
                                If m_BackgroundTagV05Quality Then
                                    If m_BackgroundTagV05Value Then
                                        BackColorV05 = True
                                    End If
                                Else
                                    BackColorBadQuality = True
                                End If
                            End If '(End BackColorV05OPCSystems_Tag)
                        End If
                    End If
                End If
            End If

            '2 Set BackColor
            If BackColorBadQuality Then
                ' Only one flag can be set by the walk, so exactly one of these branches applies.
                BackColor = CType(m_BackColorBadQualityColor, Color)
            ElseIf BackColorV01 Then
                BackColor = CType(m_BackColorTrue, Color)
            ElseIf BackColorV02 Then
                BackColor = CType(m_BackColorV02True, Color)
            ElseIf BackColorV03 Then
                BackColor = CType(m_BackColorV03True, Color)
            ElseIf BackColorV04 Then
                BackColor = CType(m_BackColorV04True, Color)
            ElseIf BackColorV05 Then
                BackColor = CType(m_BackColorV05True, Color)
            Else
                ' Reached when each configured BackColor level is good and false.
                BackColor = CType(m_BackColorFalse, Color)
            End If
            '(End set BackColor)

        End If '(End SetBackColor)

        'End BackColorOPCSystems_Tag Values


        If m_ImageIndexTagPath = FullTagPath Then
            ' Good Quality and each Value
            If Quality Then
                ' The same rule holds for each type: convert to Double, multiply by the gain,
                ' round down with Int, add the offset, assign. A NaN or a result outside Integer
                ' range fails the conversion to Integer, and an index below -1 is refused by
                ' ImageIndex; either way the Catch applies the bad-quality index.
                Try
                    Dim ImageIndexReal As Double
                    Dim ImageIndexInteger As Integer
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Double and Single values are multiplied directly; the other types go
                            ' through ImageIndexReal first.
                            ImageIndexInteger = Int(DoubleValue * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.IntegerNumber
                            ' Example: Integer 3 with gain 2 and offset 1 gives Int(6.0) + 1 = 7.
                            ImageIndexReal = IntegerValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.LogicalDiscrete
                            ' Booleans map to 1 or 0 before scaling, so with gain 1 and offset 0
                            ' True selects image 1 and False image 0.
                            If BooleanValue = True Then
                                ImageIndexReal = 1
                            Else
                                ImageIndexReal = 0
                            End If
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.TextString
                            ' Numeric text is parsed: "4.7" with gain 1 gives index 4. Other
                            ' non-empty text counts as 1 and empty text as 0.
                            If IsNumeric(StringValue) Then
                                ImageIndexReal = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                ImageIndexReal = 1
                            Else
                                ImageIndexReal = 0
                            End If
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.LongInteger
                            ImageIndexReal = LongValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.ULongInteger
                            ' A ULong converts to Double, which holds integers exactly only up to
                            ' 2^53; larger values are rounded before scaling.
                            ImageIndexReal = ULongValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.UIntegerNumber
                            ImageIndexReal = UIntegerValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.ShortInteger
                            ImageIndexReal = ShortValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.UShortInteger
                            ImageIndexReal = UShortValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.SByteInteger
                            ImageIndexReal = SByteValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.ByteInteger
                            ImageIndexReal = ByteValue
                            ImageIndexInteger = Int(ImageIndexReal * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                        Case UpdateDataTypes.SingleFloat
                            ' The Single is widened when multiplied by the Double gain: Single 0.7
                            ' is stored as about 0.69999999, so with gain 10 Int gives 6, not 7.
                            ImageIndexInteger = Int(SingleValue * m_ImageIndexGain) + m_ImageIndexOffset
                            ImageIndex = ImageIndexInteger
                    End Select
                Catch ex As Exception
                    ' Shared fallback for conversion failures and refused indexes; bad-quality
                    ' updates take the Else below instead.
                    ImageIndex = m_ImageIndexBadQualityIndex
                End Try
            Else
                ' Covers bad quality from the source, a Nothing value and an unrecognised type.
                ImageIndex = m_ImageIndexBadQualityIndex
            End If
            'End Good Quality and each Value
        End If ' End ImageIndexTagPath


        'Location.X
        If m_Location_X_TagPath = FullTagPath Then
            ' Good Quality and each Value
            If Quality Then
                ' Location.X uses the same conversion rules as ImageIndex and writes the result to
                ' Left.
                Try
                    Dim PositionReal As Double
                    Dim PositionInteger As Integer
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: 12.5 with gain 8 and offset 20 gives Int(100.0) + 20 = 120.
                            PositionInteger = Int(DoubleValue * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.IntegerNumber
                            PositionReal = IntegerValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue = True Then
                                PositionReal = 1
                            Else
                                PositionReal = 0
                            End If
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.TextString
                            ' Numeric text such as "-15" with gain 1 and offset 0 moves the
                            ' control to -15, partly past the left edge of its container.
                            If IsNumeric(StringValue) Then
                                PositionReal = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                PositionReal = 1
                            Else
                                PositionReal = 0
                            End If
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.LongInteger
                            PositionReal = LongValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.ULongInteger
                            PositionReal = ULongValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.UIntegerNumber
                            PositionReal = UIntegerValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.ShortInteger
                            PositionReal = ShortValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.UShortInteger
                            PositionReal = UShortValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.SByteInteger
                            PositionReal = SByteValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.ByteInteger
                            PositionReal = ByteValue
                            PositionInteger = Int(PositionReal * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                        Case UpdateDataTypes.SingleFloat
                            PositionInteger = Int(SingleValue * m_Location_X_Gain) + m_Location_X_Offset
                            Left = PositionInteger
                    End Select
                Catch ex As Exception
                    ' A failed conversion, such as a scaled value too large for Integer, puts the
                    ' control at the bad-quality X.
                    Left = m_Location_X_BadQualityPosition
                End Try
            Else
                Left = m_Location_X_BadQualityPosition
            End If
            'End Good Quality and each Value
        End If 'End Location_X_OPCSystems_Tag


        'Location.Y
        If m_Location_Y_TagPath = FullTagPath Then
            ' Good Quality and each Value
            If Quality Then
                ' Location.Y follows the X rules and writes the result to Top.
                Try
                    Dim PositionReal As Double
                    Dim PositionInteger As Integer
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: 2.25 with gain 4 and offset 0 gives Int(9.0) = 9.
                            PositionInteger = Int(DoubleValue * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.IntegerNumber
                            PositionReal = IntegerValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue = True Then
                                PositionReal = 1
                            Else
                                PositionReal = 0
                            End If
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.TextString
                            ' Text "12" with gain 2 places the top edge at 24 plus the offset;
                            ' non-numeric text counts as 1.
                            If IsNumeric(StringValue) Then
                                PositionReal = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                PositionReal = 1
                            Else
                                PositionReal = 0
                            End If
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.LongInteger
                            PositionReal = LongValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.ULongInteger
                            PositionReal = ULongValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.UIntegerNumber
                            PositionReal = UIntegerValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.ShortInteger
                            PositionReal = ShortValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.UShortInteger
                            PositionReal = UShortValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.SByteInteger
                            PositionReal = SByteValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.ByteInteger
                            PositionReal = ByteValue
                            PositionInteger = Int(PositionReal * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                        Case UpdateDataTypes.SingleFloat
                            PositionInteger = Int(SingleValue * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = PositionInteger
                    End Select
                Catch ex As Exception
                    ' A failed conversion puts the control at the bad-quality Y.
                    Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                Top = m_Location_Y_BadQualityPosition
            End If
            'End Good Quality and each Value
        End If 'End Location_Y_OPCSystems_Tag


        'Size.Width
        If m_Size_Width_TagPath = FullTagPath Then
            ' Good Quality and each Value
            If Quality Then
                ' Width follows the same rules; the result is written to Width.
                Try
                    Dim SizeReal As Double
                    Dim SizeInteger As Integer
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: 99.99 with gain 1 and offset 1 gives Int(99.99) + 1 = 100.
                            SizeInteger = Int(DoubleValue * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.IntegerNumber
                            SizeReal = IntegerValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue = True Then
                                SizeReal = 1
                            Else
                                SizeReal = 0
                            End If
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.TextString
                            If IsNumeric(StringValue) Then
                                ' Numeric text is parsed first; any other non-empty text becomes 1
                                ' before scaling.
                                SizeReal = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                SizeReal = 1
                            Else
                                SizeReal = 0
                            End If
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.LongInteger
                            SizeReal = LongValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.ULongInteger
                            SizeReal = ULongValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.UIntegerNumber
                            SizeReal = UIntegerValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.ShortInteger
                            SizeReal = ShortValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.UShortInteger
                            SizeReal = UShortValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.SByteInteger
                            SizeReal = SByteValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.ByteInteger
                            SizeReal = ByteValue
                            SizeInteger = Int(SizeReal * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                        Case UpdateDataTypes.SingleFloat
                            SizeInteger = Int(SingleValue * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = SizeInteger
                    End Select
                Catch ex As Exception
                    ' A failed conversion applies the bad-quality width.
                    Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                Width = m_Size_Width_BadQualityWidth
            End If
            'End Good Quality and each Value
        End If 'End Size_Width_OPCSystems_Tag


        'Size.Height
        If m_Size_Height_TagPath = FullTagPath Then
            ' Good Quality and each Value
            If Quality Then
                ' Height follows the same rules; the result is written to Height.
                Try
                    Dim SizeReal As Double
                    Dim SizeInteger As Integer
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: 0.5 with gain 40 and offset 8 gives Int(20.0) + 8 = 28.
                            SizeInteger = Int(DoubleValue * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.IntegerNumber
                            SizeReal = IntegerValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue = True Then
                                SizeReal = 1
                            Else
                                SizeReal = 0
                            End If
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.TextString
                            If IsNumeric(StringValue) Then
                                SizeReal = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                SizeReal = 1
                            Else
                                SizeReal = 0
                            End If
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.LongInteger
                            SizeReal = LongValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.ULongInteger
                            SizeReal = ULongValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.UIntegerNumber
                            SizeReal = UIntegerValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.ShortInteger
                            SizeReal = ShortValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.UShortInteger
                            SizeReal = UShortValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.SByteInteger
                            SizeReal = SByteValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.ByteInteger
                            SizeReal = ByteValue
                            SizeInteger = Int(SizeReal * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                        Case UpdateDataTypes.SingleFloat
                            SizeInteger = Int(SingleValue * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = SizeInteger
                    End Select
                Catch ex As Exception
                    ' A failed conversion applies the bad-quality height.
                    Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                Height = m_Size_Height_BadQualityHeight
            End If
            'End Good Quality and each Value
        End If 'End Size_Height_OPCSystems_Tag


        'Tag
        If m_TagTagPath = FullTagPath Then
            ' Like Text, the timestamp option is tested before quality, so bad-quality updates
            ' still store the formatted timestamp in Tag.
            If m_TagShowTimeStamp Then
                Try
                    Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch
                End Try
            ElseIf Quality Then
                Try
                    ' Numbers use the Tag formats and Booleans the Tag True and False texts.
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            Tag = DoubleValue.ToString(m_TagFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            Tag = IntegerValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                Tag = m_TagFormatBooleanTrue
                            Else
                                Tag = m_TagFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' Strings go into Tag as they are; there is no Tag counterpart of the
                            ' Text string format.
                            Tag = StringValue
                        Case UpdateDataTypes.LongInteger
                            Tag = LongValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            Tag = ULongValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Tag = UIntegerValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Tag = ShortValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Tag = UShortValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Tag = SByteValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Tag = ByteValue.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            Tag = SingleValue.ToString(m_TagFormatFloat)
                    End Select
                Catch ex As Exception
                    ' Any formatting exception stores the bad-quality text, the same as a
                    ' bad-quality update.
                    Tag = m_TagBadQualityText
                End Try
            Else
                Tag = m_TagBadQualityText
            End If
        End If 'End TagOPCSystems_Tag


        'VisibleOPCSystems_Tag
        If m_VisibleTagPath = FullTagPath Then
            ' Example with VisibleOPCSystemsOnTrue True: a Short 0 hides the control and a Short
            ' -1 shows it.
            If Quality Then
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' Reached only if setting Visible throws.
                    Visible = m_VisibleBadQualityVisible
                End Try
            Else
                Visible = m_VisibleBadQualityVisible
            End If
        End If 'End VisibleOPCSystems_Tag

        'CheckedOPCSystems_Tag
        If m_CheckedTagPath = FullTagPath Then
            ' Closing the gate keeps WriteValue from writing while Checked is driven from the tag;
            ' it is reopened after the update, the bad-quality branch included.
            m_EnableSetValue = False ' Set to false to Avoid Recursion
            If Quality Then
                Try
                    Select Case DataType
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue <> 0.0# Then
                                ' With AutoCheck on, checking this button from the tag unchecks
                                ' the other radio buttons in the same container; setting it False
                                ' checks no other button.
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BooleanValue Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue <> "" Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue <> 0 Then
                                Checked = m_CheckedOnTrue
                            Else
                                Checked = Not m_CheckedOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' Reached only if setting Checked throws.
                    Checked = m_CheckedBadQualityChecked
                End Try
            Else
                Checked = m_CheckedBadQualityChecked
            End If
            ' Reopened after each update of the checked tag, so a runtime change of
            ' CheckedOPCSystems_Tag blocks writes only until the new tag's first update.
            m_EnableSetValue = True ' Performed Recursion Avoidance
        End If 'End CheckedOPCSystems_Tag

    End Sub 'SetFinalValues

    ''' <summary>
    ''' Collects the non-empty binding paths into an array, growing it one slot at a time in the
    ''' fixed order of the checks below. SetValueOPCSystems_Tag is not included. Example: with only
    ''' Text and Checked bound, the result is the Text path followed by the Checked path.
    ''' </summary>
    Private Function ListOfTagPaths() As String()

        ' Starts as a zero-length array, so GetLength(0) is 0 and ReDim Preserve Tags(0) creates
        ' the first slot.
        Dim Tags() As String = New String() {} ' New Array to Store List of Tag Paths.

        If m_TextTagPath <> "" Then
            ' ReDim Preserve Tags(n) makes n + 1 slots, so passing the current length adds exactly
            ' one and the new path goes at length - 1.
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_TextTagPath
        End If

        If m_BackColorTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_BackColorTagPath
        End If

        If m_EnabledTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_EnabledTagPath
        End If

        If m_ForeColorTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_ForeColorTagPath
        End If

        If m_ImageIndexTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_ImageIndexTagPath
        End If

        If m_Location_X_TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_Location_X_TagPath
        End If

        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_Location_Y_TagPath
        End If

        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_Size_Width_TagPath
        End If

        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_Size_Height_TagPath
        End If

        If m_TagTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_TagTagPath
        End If

        If m_VisibleTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_VisibleTagPath
        End If

        ' The Checked path is listed after the display paths and before the V02 to V05 colour
        ' levels.
        If m_CheckedTagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_CheckedTagPath
        End If

        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_BackColorV02TagPath
        End If

        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_BackColorV03TagPath
        End If

        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_BackColorV04TagPath
        End If

        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_BackColorV05TagPath
        End If

        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If

        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If

        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If

        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve Tags(Tags.GetLength(0))
            Tags(Tags.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If

        Return Tags

    End Function 'ListOfTagPaths

#End Region


#Region " Mouse and Key Events"

    ''' <summary>
    ''' Calls WriteValue on each mouse-button release, left or right, so clicking an already checked
    ''' button sends the value again.
    ''' </summary>
    Private Sub OPCControlsRadioButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        WriteValue()
    End Sub

    ''' <summary>
    ''' Any key released while this control has focus calls WriteValue, so releasing Space on a
    ''' checked button sends the value again.
    ''' </summary>
    Private Sub OPCControlsRadioButton_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        WriteValue()
    End Sub

    ''' <summary>
    ''' Writes the configured value for SetValueOPCSystemsDataType to SetValueOPCSystems_Tag. Four
    ''' conditions must hold: m_EnableSetValue, SetValueOPCSystems True, a non-empty path, and Checked;
    ''' an unchecked button writes nothing. Every exception in the write is swallowed, so a failed
    ''' write leaves no trace here.
    ''' </summary>
    Private Sub WriteValue()

        ' Closed until Init runs, while SetFinalValues applies a Checked update, and after a
        ' runtime change of the Checked path until that tag's next update.
        If Not m_EnableSetValue Then Exit Sub

        ' Both the enable flag and a destination path are required before any value is chosen.
        If m_SetValue And m_SetValueTagPath <> "" Then

            Dim Value As Object
            Dim TagPath As String = m_SetValueTagPath

            ' Records that m_SetValueDataType matched one of the four cases.
            Dim DataTypeMatched As Boolean = False

            Try

                ' An enum value outside the four members leaves DataTypeMatched False, so nothing
                ' is written.
                Select Case m_SetValueDataType

                    Case DataTypeTypes.FloatNumber

                        ' The configured value is taken, and written below, only while Checked is True.
                        If Checked Then
                            Value = m_SetValueFloatValueChecked
                        End If
                        DataTypeMatched = True

                    Case DataTypeTypes.IntegerNumber

                        If Checked Then
                            Value = m_SetValueIntegerValueChecked
                        End If
                        DataTypeMatched = True

                    Case DataTypeTypes.LogicalDiscrete

                        If Checked Then
                            Value = m_SetValueBooleanValueChecked
                        End If
                        DataTypeMatched = True

                    Case DataTypeTypes.TextString

                        If Checked Then
                            Value = m_SetValueStringValueChecked
                        End If
                        DataTypeMatched = True

                End Select

                ' Value is assigned only inside a Checked branch, so testing Checked here ensures
                ' it holds a configured value before the write.
                If DataTypeMatched AndAlso Checked Then
                    ' WriteTags takes parallel arrays, so the single path and value go into
                    ' one-element arrays whose index 0 belongs together.
                    Dim TagPaths(0) As String, TagValues(0) As Object
                    TagPaths(0) = TagPath
                    TagValues(0) = Value
                    ' With operator events on, matching one-element description, priority and
                    ' group arrays are passed in the same positions as the path and value.
                    If m_SetValueOperatorEvent Then
                        Dim OperatorEventDescriptions(0), OperatorEventGroups(0) As String
                        Dim OperatorEventPriorities(0) As Integer
                        OperatorEventDescriptions(0) = m_SetValueOperatorEventDescription
                        OperatorEventPriorities(0) = m_SetValueOperatorEventPriority
                        OperatorEventGroups(0) = m_SetValueOperatorEventGroup
                        ModuleOPCSystems.WriteTags(TagPaths, TagValues, False, Nothing, True, OperatorEventDescriptions, OperatorEventPriorities, OperatorEventGroups, "", "")
                    Else
                        ' Plain write without operator-event data.
                        ModuleOPCSystems.WriteTags(TagPaths, TagValues, "", "")
                    End If
                End If

            Catch ex As Exception
            End Try

        End If 'Not NULL

    End Sub 'WriteValue

#End Region


End Class
