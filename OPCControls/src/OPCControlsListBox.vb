' A Windows Forms list box whose selection, text, colors, enabled and visible state, position,
' size and Tag follow live values that ModuleOPCSystems delivers by tag path. It can also write
' the operator's selection back to the selected-index tag. Each tag-related property setter stores
' its setting and calls StartRuntime, which gathers every non-empty path and registers them under
' this instance's random GUID together with the UpdateValues delegate. Incoming values pass from
' UpdateValues to SetValues, which marshals onto the UI thread with Invoke, and then to
' SetFinalValues, which classifies the value's type once and applies it to every property bound to
' that path. The focus handlers and m_EnableSetValue keep selection changes made by the program
' from being written back.
Imports System.ComponentModel
Imports System.Security.Cryptography

<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.ListBox))> _
Partial Public Class OPCControlsListBox


    'Value Data Type
    Private Enum UpdateDataTypes
        ''' <summary>
        ''' NotSet is what m_LastIndexDataType holds until the first good selected-index value
        ''' arrives. SelectedIndexChanged sends it to its Case Else, which writes the index as a
        ''' Double. The other members are the codes SetFinalValues assigns after an exact
        ''' runtime-type match, and every later block uses them to choose which typed local to read.
        ''' </summary>
        NotSet = -1
        'enumeration of values for a Float variable
        DoubleFloat = 0
        'enumeration of values for a Single Float variable
        SingleFloat = 1
        'enumeration of values for a SByte Integer variable
        SByteInteger = 2
        'enumeration of values for a Byte Integer variable
        ByteInteger = 3
        'enumeration of values for a Short Integer variable
        ShortInteger = 4
        'enumeration of values for a Unsigned Short Integer variable
        UShortInteger = 5
        'enumeration of values for a Integer variable
        IntegerNumber = 6
        'enumeration of values for a Unsigned Integer variable
        UIntegerNumber = 7
        'enumeration of values for a Long Integer variable
        LongInteger = 8
        'enumeration of values for a Unsigned Long Integer variable
        ULongInteger = 9
        'enumeration of values for a Logical Discrete variable
        LogicalDiscrete = 10
        'enumeration of values for a String variable
        TextString = 11
    End Enum

    'Tag Name of SetValues Callback function
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, _
     ByVal Value As Object, _
     ByVal Quality As Boolean, _
     ByVal TimeStamp As System.DateTime)

    ''' <summary>
    ''' Invoke target that runs SetFinalValues on the UI thread. It is created once per instance, so
    ''' SetValues reuses the same delegate for every update. The ControlUpdateDelegate field below
    ''' wraps UpdateValues in ModuleOPCSystems.DelegateControlUpdateValues. StartRuntime passes that
    ''' same object to AddControlGUID on every registration.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)

    'Delegate for Calling OPCClient
    Private ControlUpdateDelegate As New ModuleOPCSystems.DelegateControlUpdateValues(AddressOf UpdateValues)

    'OPC Property Variables
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set True by StartRuntime only after a non-empty path list has been registered, and
    ''' UpdateValues drops every incoming value while it is False. No code in this class sets it
    ''' back to False, so later clearing every path leaves it True.
    ''' </summary>
    Private m_InRuntime As Boolean
    'OPC Property Member Variables
    Private m_SetValue As Boolean = False
    ''' <summary>
    ''' Operator-event settings, read only when SetValueOperatorEvent is True and then copied into
    ''' the WriteTags overload that takes description, priority and group arrays. Unlike the tag
    ''' properties, their setters do not call StartRuntime: they shape writes, not subscriptions.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    Private m_SetValueOperatorEventGroup As String = "Operator Events"
    ''' <summary>
    ''' Gate checked first in SelectedIndexChanged. It starts False at field initialization and Init
    ''' sets it True after InitializeComponent. SetFinalValues holds it False while it moves the
    ''' selection, so tag-driven changes are not written back. The SelectedIndexOPCSystems_Tag
    ''' setter also clears it, and it stays cleared until the next selected-index update reaches the
    ''' end of that block in SetFinalValues.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False

    'Local Variables for OPC SelectedIndex Property
    Private m_SelectedIndexTagPath As String = ""
    ''' <summary>
    ''' Index shown when the selected-index tag has bad quality, when its value cannot become a
    ''' usable index, or at once when the path changes at runtime. Zero selects the first item and
    ''' -1 clears the selection.
    ''' </summary>
    Private m_SelectedIndexBadQualityIndex As Integer = 0
    ''' <summary>
    ''' When True, incoming values do not move the selection while the list has focus, so an
    ''' operator's choice in progress is not overwritten. The newest value is still stored in
    ''' m_LastIndexValue, and the LostFocus handler applies it when focus leaves.
    ''' </summary>
    Private m_SelectedIndexDisableUpdateWithFocus As Boolean = True
    ''' <summary>
    ''' Kept current by the GotFocus and LostFocus handlers. It has two roles: together with the
    ''' flag above it suppresses tag-driven index changes, and SelectedIndexChanged requires it
    ''' True, so only selections made while the control has focus reach the tag.
    ''' </summary>
    Private m_HasFocus As Boolean = False
    'OPC Property Member Variables for SelectedIndex Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for SelectedIndex Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property SelectedIndexOPCSystems_Tag() As String
        Get
            Return m_SelectedIndexTagPath
        End Get
        Set(ByVal Value As String)
            ' A different path at runtime first shows the bad-quality index, so the list no longer
            ' shows a selection derived from the old tag. m_EnableSetValue is cleared beforehand
            ' so that this change is not written to either tag. It remains cleared until
            ' SetFinalValues next handles the selected-index path.
            If Value <> m_SelectedIndexTagPath Then
                m_EnableSetValue = False
                If Not IsDesignerHosted() Then
                    Me.SelectedIndex = m_SelectedIndexBadQualityIndex
                End If
            End If
            m_SelectedIndexTagPath = Value
            ' StartRuntime runs even when the path is unchanged and sends the complete current
            ' list to AddControlGUID again. While the GUID is still empty, as during
            ' InitializeComponent inside the constructor, it returns without registering.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), _
     Description("SelectedIndex when OPC Systems Tag and Parameter for SelectedIndexOPCSystems_Tag has bad quality"), _
     DefaultValue(0)> _
    Public Property SelectedIndexOPCSystemsBadQualityIndex() As Integer
        Get
            Return m_SelectedIndexBadQualityIndex
        End Get
        Set(ByVal Value As Integer)
            m_SelectedIndexBadQualityIndex = Value
            ' Changing only the fallback index leaves the current selection alone. The new index
            ' takes effect the next time a bad or unusable value arrives, on a runtime path
            ' change, or on a LostFocus replay of a bad value. StartRuntime still re-sends the
            ' unchanged path list.
            StartRuntime()
        End Set
    End Property
    <Category("OPC Systems"), _
     Description("Disable SelectedIndex Update when Control has Focus"), _
     DefaultValue(True)> _
    Public Property SelectedIndexOPCSystemsDisableUpdateWithFocus() As Boolean
        Get
            Return m_SelectedIndexDisableUpdateWithFocus
        End Get
        Set(ByVal Value As Boolean)
            ' Read on every update and nowhere else, so it takes effect with the next incoming
            ' value. Turning it off while the list has focus does not reapply the stored value
            ' until a new value arrives or focus leaves.
            m_SelectedIndexDisableUpdateWithFocus = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC Text Property
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Shown in Text when the text tag has bad quality, when formatting throws, or at once when the
    ''' path changes at runtime. It is never used while TextShowTimeStamp is True, because that
    ''' branch does not look at quality.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' .NET custom numeric format applied to Double and Single values; with the default, 3.14159
    ''' becomes "3.142". The integer format below is applied to every integer type, so its default
    ''' "0" turns 42 into "42" and -7 into "-7".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    Private m_TextFormatInteger As String = "0"
    ''' <summary>
    ''' Literal strings shown for Boolean values. They are not format strings, so whatever is
    ''' entered appears exactly as typed, including an empty string.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' Composite format passed to String.Format with the string value as argument zero. With "Level
    ''' {0} %" and the value "42", the text becomes "Level 42 %". A format with unbalanced braces
    ''' makes String.Format throw FormatException, which SetFinalValues turns into the bad-quality
    ''' text.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' .NET custom DateTime format applied to the value's timestamp. The default gives month, day,
    ''' four-digit year, then 24-hour hours, minutes, seconds and milliseconds. In custom formats,
    ''' "/" and ":" become the current culture's date and time separators.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    'OPC Property Member Variables for Text Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for Text Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' A different path at runtime shows the bad-quality text until the new tag reports.
            ' Setting Text on a ListBox also makes it look for an item with that exact text and
            ' select it, so this assignment can change the selection.
            If Value <> m_TextTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Text = m_TextBadQualityText
                End If
            End If
            m_TextTagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property
    ''' <summary>
    ''' While True, each update of the text tag replaces Text with the formatted timestamp only.
    ''' Quality, value and value type are all ignored, so even a bad or unsupported value still
    ''' shows its time.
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
    End Property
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
    End Property

    ''' <summary>
    ''' Snapshot of the last selected-index update. The data type is recorded only for good values
    ''' and tells SelectedIndexChanged which .NET type to write back, so a tag that reported a Short
    ''' is written a Short. Value and quality are stored even when focus suppresses the on-screen
    ''' change, and the LostFocus handler replays them.
    ''' </summary>
    Private m_LastIndexDataType As UpdateDataTypes = UpdateDataTypes.NotSet
    Private m_LastIndexValue As Object
    Private m_LastIndexQuality As Boolean


    'Local Variables for OPC BackColor Property
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' Declared As Object although they always hold Color values. The Color properties return them,
    ''' and Me.BackColor accepts them through implicit unboxing, which compiles only with Option
    ''' Strict Off. The ShouldSerialize methods therefore call Equals on the boxed Color.
    ''' </summary>
    Private m_BackColorTrue As Object = System.Drawing.Color.Lime
    Private m_BackColorFalse As Object = System.Drawing.Color.Red
    Private m_BackColorBadQualityColor As Object = System.Drawing.Color.Yellow
    'OPC Property Member Variables for BackColor Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for BackColor Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' A different path at runtime paints the bad-quality color and marks slot one's stored
            ' quality bad. If the new path is not empty, the next priority evaluation stops at
            ' slot one with bad quality until the new tag sends a good value.
            If Value <> m_BackColorTagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV01Quality = False
                End If
            End If
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Windows Forms designer convention: returning False keeps the designer from writing
    ''' BackColorOPCSystemsTrue into the form's code. The Color properties have no DefaultValue
    ''' attribute, so this method decides. Color.Equals compares more than the ARGB value, so a
    ''' custom color with Lime's exact ARGB still counts as changed and is written.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        Return Not m_BackColorTrue.Equals(System.Drawing.Color.Lime)
    End Function
    ''' <summary>
    ''' The setter stores the color but does not repaint. The control shows the new color only after
    ''' the next back-color tag update reruns the priority evaluation in SetFinalValues.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("BackColor when BackColorOPCSystems_Tag value is True")> _
    Public Property BackColorOPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Same designer rule against Red. A False color that equals Red is left out of generated code
    ''' and restored from the field initializer at load.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        Return Not m_BackColorFalse.Equals(System.Drawing.Color.Red)
    End Function
    <Category("OPC Systems"), _
     Description("BackColor when BackColorOPCSystems_Tag value is False")> _
    Public Property BackColorOPCSystemsFalse() As System.Drawing.Color
        Get
            Return m_BackColorFalse
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Same designer rule against Yellow. This one color serves bad quality for all five back-color
    ''' slots and for runtime path changes.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_BackColorBadQualityColor.Equals(System.Drawing.Color.Yellow)
    End Function
    <Category("OPC Systems"), _
     Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
    Public Property BackColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property



    'Local Variables for OPC Enabled Property
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' Enabled state applied when the enabled tag has bad quality, when its value cannot be
    ''' evaluated, and at once when the path changes at runtime. With the default True, the list
    ''' stays usable when data is missing.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    Private m_EnabledOnTrue As Boolean = True
    'OPC Property Member Variables for Enabled Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for Enabled Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime path change applies the bad-quality Enabled state at once. At design time
            ' nothing changes, because Enabled is left to the designer.
            If Value <> m_EnabledTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Enabled = m_EnabledBadQualityEnabled
                End If
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Polarity switch: SetFinalValues sets Enabled to this value when the tag is true and to its
    ''' negation when it is false. With False, a value of 0 enables the list and any nonzero value
    ''' disables it.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable ListBox when EnabledOPCSystems_Tag is False."), _
     DefaultValue(True)> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC ForeColor Property
    Private m_ForeColorTagPath As String = ""
    ''' <summary>
    ''' ForeColor defaults follow the back-color set: DarkGreen for a true first slot, DarkRed when
    ''' no slot is true, Gray for bad quality. Like the back colors, they are stored As Object and
    ''' reach Me.ForeColor by implicit unboxing.
    ''' </summary>
    Private m_ForeColorTrue As Object = System.Drawing.Color.DarkGreen
    Private m_ForeColorFalse As Object = System.Drawing.Color.DarkRed
    Private m_ForeColorBadQualityColor As Object = System.Drawing.Color.Gray
    'OPC Property Member Variables for ForeColor Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for ForeColor Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime path change paints the bad-quality fore color and marks slot one bad. If
            ' the new path is not empty, every evaluation then stops at slot one with bad quality,
            ' because slot one is always examined first, until the new tag reports good.
            If Value <> m_ForeColorTagPath Then
                If Not IsDesignerHosted() Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Same designer rule as the back-color methods, against DarkGreen. The slot two to five
    ''' fore-color methods below also compare with DarkGreen, so each slot's color is left out of
    ''' designer code while it matches.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        Return Not m_ForeColorTrue.Equals(System.Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
    Public Property ForeColorOPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        Return Not m_ForeColorFalse.Equals(System.Drawing.Color.DarkRed)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
    Public Property ForeColorOPCSystemsFalse() As System.Drawing.Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_ForeColorBadQualityColor.Equals(System.Drawing.Color.Gray)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
    Public Property ForeColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC BackColor 2nd Priority Property
    Private m_BackColorV02TagPath As String = ""
    ''' <summary>
    ''' Every lower-priority back color defaults to Lime, the same as slot one's true color, so
    ''' until they are changed any true slot gives the same color. Only slot one has a False color
    ''' and a bad-quality color, and those serve all five slots.
    ''' </summary>
    Private m_BackColorV02True As Object = System.Drawing.Color.Lime
    'OPC Property Member Variables for BackColor 2nd Priority Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Clears only slot two's stored quality. The evaluation walks the slots in order and
            ' stops at the first true or bad one, so this slot's bad state shows only if every
            ' configured higher slot is good and false.
            If Value <> m_BackColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Designer rule against Lime for slot two. Slots three to five repeat it with their own
    ''' fields.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return Not m_BackColorV02True.Equals(System.Drawing.Color.Lime)
    End Function
    ''' <summary>
    ''' Used only when each configured higher slot is good and false and this slot is good and true,
    ''' which is the check performed by the priority walk in SetFinalValues.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property

    'Local Variables for OPC BackColor 3rd Priority Property
    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = System.Drawing.Color.Lime
    'OPC Property Member Variables for BackColor 3rd Priority Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' Paints the bad-quality color at once for slot three. The next back-color update
            ' walks the slots again and replaces that color if slot one or two is good and true,
            ' because slot three is then never examined.
            If Value <> m_BackColorV03TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        Return Not m_BackColorV03True.Equals(System.Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), _
     Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC BackColor 4th Priority Property
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = System.Drawing.Color.Lime
    'OPC Property Member Variables for BackColor 4th Priority Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' Same as the slot three setter for slot four. The walk reaches this slot only when
            ' slots one to three are each unconfigured or good and false.
            If Value <> m_BackColorV04TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        Return Not m_BackColorV04True.Equals(System.Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), _
     Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC BackColor 5th Priority Property
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = System.Drawing.Color.Lime
    'OPC Property Member Variables for BackColor 5th Priority Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' Slot five is the last one examined. When it is good and false and every configured
            ' higher slot is good and false, the result is BackColorOPCSystemsFalse.
            If Value <> m_BackColorV05TagPath Then
                If Not IsDesignerHosted() Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        Return Not m_BackColorV05True.Equals(System.Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), _
     Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV05OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Latest truth value and quality of each back-color slot. They are kept between calls because
    ''' each SetFinalValues call carries only one tag, and the priority walk combines the stored
    ''' state of all five. Every quality starts False, so a configured slot that has not yet
    ''' reported counts as bad.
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


    'Local Variables for OPC ForeColor 2nd Priority Property
    Private m_ForeColorV02TagPath As String = ""
    Private m_ForeColorV02True As Object = System.Drawing.Color.DarkGreen
    'OPC Property Member Variables for ForeColor 2nd Priority Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Marks fore-color slot two bad and paints the bad-quality fore color at once. A later
            ' fore-color update walks the slots again and replaces it if slot one is good and
            ' true, since slot two is then not examined.
            If Value <> m_ForeColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Designer rule against DarkGreen for fore-color slot two; slots three to five repeat it.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV02True.Equals(System.Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property

    'Local Variables for OPC ForeColor 3rd Priority Property
    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = System.Drawing.Color.DarkGreen
    'OPC Property Member Variables for ForeColor 3rd Priority Property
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
                If Not IsDesignerHosted() Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV03True.Equals(System.Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC ForeColor 4th Priority Property
    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = System.Drawing.Color.DarkGreen
    'OPC Property Member Variables for ForeColor 4th Priority Property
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
                If Not IsDesignerHosted() Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV04Quality = False
                End If
            End If
            m_ForeColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV04True.Equals(System.Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property


    'Local Variables for OPC ForeColor 5th Priority Property
    Private m_ForeColorV05TagPath As String = ""
    Private m_ForeColorV05True As Object = System.Drawing.Color.DarkGreen
    'OPC Property Member Variables for ForeColor 5th Priority Property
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
                If Not IsDesignerHosted() Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV05Quality = False
                End If
            End If
            m_ForeColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV05True.Equals(System.Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV05OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Fore-color version of the background slot fields: stored truth and quality for each slot.
    ''' All qualities stay False until each tag reports good, and they are combined on every
    ''' fore-color update.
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


    'Local Variables for OPC Postion.X Property
    Private m_Location_X_TagPath As String = ""
    ''' <summary>
    ''' Left edge used when the X tag is bad or unusable and when its path changes at runtime.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Scaling for Left = Int(value × gain) + offset. Int rounds toward negative infinity before
    ''' the offset is added. With gain 2.5, offset 10 and value 3: Int(7.5) + 10 = 17. With value
    ''' -3: Int(-7.5) + 10 = -8 + 10 = 2.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1.0
    Private m_Location_X_Offset As Integer = 0
    'OPC Property Member Variables for Location.X Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for Location.X Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' The bad-quality position applies at once on a runtime path change, so the control
            ' can move before the new tag has reported.
            If Value <> m_Location_X_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Left = m_Location_X_BadQualityPosition
                End If
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Gain is a Double and offset an Integer, so fractional scaling happens before truncation and
    ''' the offset always adds whole pixels. A gain of 0 holds the control at the offset for any
    ''' good value.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
     DefaultValue(1.0)> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property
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
    End Property


    'Local Variables for OPC Postion.Y Property
    Private m_Location_Y_TagPath As String = ""
    ''' <summary>
    ''' Top edge used for bad quality, unusable values and runtime path changes, just as the X
    ''' fallback is used for Left.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1.0
    Private m_Location_Y_Offset As Integer = 0
    'OPC Property Member Variables for Location.Y Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for Location.Y Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            ' Top version of the X path setter. Y values reach Top through the same Int(gain ×
            ' value) + offset formula.
            If Value <> m_Location_Y_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Top = m_Location_Y_BadQualityPosition
                End If
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Example: gain 0.5, offset 100 and a tag value of 41 give Int(20.5) + 100 = 120 for Top.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
     DefaultValue(1.0)> _
    Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property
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
    End Property


    'Local Variables for OPC Size.Width Property
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' Width used for bad or unusable values and for runtime path changes. This 100 and the height
    ''' default of 16 replace whatever size the designer set.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    Private m_Size_Width_Gain As Double = 1.0
    Private m_Size_Width_Offset As Integer = 0
    'OPC Property Member Variables for Size.Width Property
    <Category("OPC Systems"), _
     Description("OPC Systems Tag and Parameter for Size Width Property"), _
     DefaultValue(""), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime path change resizes at once to the bad-quality width, before the new tag
            ' reports.
            If Value <> m_Size_Width_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Width = m_Size_Width_BadQualityWidth
                End If
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Example: gain 4, offset 20 and value 12.3 give Int(49.2) + 20 = 69 for Width.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
     DefaultValue(1.0)> _
    Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property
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
    End Property


    'Local Variables for OPC Size.Height Property
    Private m_Size_Height_TagPath As String = ""
    ''' <summary>
    ''' Height used for bad or unusable values and for runtime path changes.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 16
    Private m_Size_Height_Gain As Double = 1.0
    Private m_Size_Height_Offset As Integer = 0
    'OPC Property Member Variables for Size.Height Property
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
                If Not IsDesignerHosted() Then
                    Me.Height = m_Size_Height_BadQualityHeight
                End If
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Example: gain 1.5, offset 16 and value 5 give Int(7.5) + 16 = 23 for Height. A value of -5
    ''' gives Int(-7.5) + 16 = -8 + 16 = 8.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
     DefaultValue(1.0)> _
    Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property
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
    End Property


    'Local Variables for OPC Tag Property
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' Tag bindings work like the Text ones, with two differences: a string value is stored
    ''' unformatted, because there is no Tag string format, and the result goes to the control's Tag
    ''' object instead of the screen.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' When True, each update of the Tag path stores only the formatted timestamp, whatever the
    ''' quality or type.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    'OPC Property Member Variables for Tag Property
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
                If Not IsDesignerHosted() Then
                    ' Me.Tag receives a String here and in SetFinalValues. This replaces any
                    ' object the application had stored in Tag.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property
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
    End Property


    'Local Variables for OPC Visible Property
    Private m_VisibleTagPath As String = ""
    ''' <summary>
    ''' Visibility applied for bad quality, for unusable values and at once on a runtime path
    ''' change. The default True keeps the list shown when data is missing.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' Visible polarity works like the Enabled pair. With False, a 0 value shows the list and any
    ''' nonzero value hides it.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True
    'OPC Property Member Variables for Visible Property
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
                If Not IsDesignerHosted() Then
                    ' Applied only at runtime, so in the designer the control stays visible
                    ' whatever this setting says.
                    Me.Visible = m_VisibleBadQualityVisible
                End If
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Read in SetFinalValues on each update of the visible path, so a change takes effect with the
    ''' next value.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show ListBox when VisibleOPCSystems_Tag is False."), _
     DefaultValue(True)> _
    Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' Field initializers have already run by this point. InitializeComponent runs before Init, so
    ''' any property setters it triggers find m_InstanceGUID empty and StartRuntime returns early.
    ''' Init then creates the GUID, sets m_EnableSetValue True and registers whatever paths are
    ''' already set. Paths that the hosting form's designer code sets later register through their
    ''' own setters.
    ''' </summary>
    Public Sub New()
        'Add any initialization after the InitializeComponent() call.
        InitializeComponent()

        'Initialize the control.
        Init()

    End Sub


    'OPC Systems Connection Properties
    <Category("OPC Systems"), _
     DefaultValue(True), _
     Description("SyncConnection property always enabled.")> _
     Public Property SyncConnection() As Boolean
        Get
            ' Always returns True. The setter discards its argument, so a value saved by the
            ' designer has no effect, and DefaultValue(True) keeps the property out of generated
            ' code.
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    'OPC Property Member Variables for SetValue
    <Category("OPC Systems"), _
     Description("Enable Setting Value of SetValueOPCSystems_Tag with Value on ListBox SelectedIndex Change"), _
     DefaultValue(False)> _
    Public Property SetValueOPCSystems() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)
            ' Only stored. SelectedIndexChanged reads it on each operator change, so toggling it
            ' needs no re-registration.
            m_SetValue = Value
        End Set
    End Property
    <Category("OPC Systems"), _
     Description("Enable Operator Event"), _
     DefaultValue(False)> _
    Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            ' When True, writes go through the WriteTags overload that carries the description,
            ' priority and group below. When False, they use the plain overload.
            m_SetValueOperatorEvent = Value
        End Set
    End Property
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
    End Property
    ''' <summary>
    ''' Priority is copied into a one-element Integer array passed to WriteTags. No range check
    ''' happens in this class.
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
    End Property
    ''' <summary>
    ''' Group defaults to "Operator Events". Like the description and priority, it reaches the write
    ''' call only when SetValueOperatorEvent is True.
    ''' </summary>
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
    End Property


    'Initializes a new instance of the control.
    Private Sub Init()
        'Create a new GUID for this instance of the control if none exists yet.
        If m_InstanceGUID = "" Then CreateNewGUID()

        'Enable List Boxes
        m_EnableSetValue = True

        'Initiate adding the control's GUID to the appropriate arrays for timer to update tags.
        StartRuntime()

    End Sub

    'Starts the update process if the control is not being run during designing time.
    Private Sub StartRuntime()
        ' Builds the subscription from the current property values whenever a tag-related setter
        ' runs, so each call reflects every non-empty path at that moment.
        Dim TagList() As String 'Array for containing list of Tag Paths used to retrieve data.

        ' Design-time hosts never register, so the designer never reaches ModuleOPCSystems from
        ' here. The check uses the cached result of IsInDesignMode.
        If IsDesignerHosted() = True Then Exit Sub
        ' Empty until Init runs CreateNewGUID, so calls made during the constructor's
        ' InitializeComponent stop here.
        If m_InstanceGUID = "" Then Exit Sub

        'Get a list of tag paths used by the control.
        TagList = ListOfTagPaths()

        'If tags exist add the control as an instance in the arrays for timer use.
        If TagList.GetLength(0) > 0 Then
            ' Passes the whole list, this instance's GUID and the UpdateValues delegate together.
            ' When the list is empty, this call is skipped entirely.
            ModuleOPCSystems.AddControlGUID(TagList, m_InstanceGUID, ControlUpdateDelegate)
            m_InRuntime = True
        End If

    End Sub

    ''' <summary>
    ''' Cache for IsInDesignMode. The usage mode is read once per instance and then reused, because
    ''' every setter calls IsDesignerHosted.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    Private m_InDesignMode As Boolean = False
    Friend Function IsInDesignMode() As Boolean
        If m_DesignModeHasBeenChecked Then
            Return m_InDesignMode
        End If

        ' If reading LicenseManager.UsageMode throws, the method reports design mode without
        ' caching. The next call tries again, and nothing is registered in the meantime.
        Try
            'Get the usage mode.  If app using the control is in design mode it gets UsageMode.DesignTime = True. 
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch ex As Exception
            Return True
        End Try
        'Only check once.
        m_DesignModeHasBeenChecked = True
        ' The cached answer is returned from now on, even if the control is later used in another
        ' mode.
        Return m_InDesignMode
    End Function
    ''' <summary>
    ''' Every design-time check in the class goes through this alias, so changing the detection
    ''' means changing only IsInDesignMode.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    'Creates a GUID (Global Unique Identifier) for the control.
    Private Sub CreateNewGUID()
        ' Builds the instance key used with ModuleOPCSystems from 16 bytes filled by
        ' RNGCryptoServiceProvider. The Guid constructor requires exactly 16 bytes, which the
        ' array with upper bound 15 provides.
        Dim myGUID As Guid
        Dim MyNewGUID() As Byte = New Byte(15) {}    'GUID consists of 128 bits.
        Dim nCrypto As New RNGCryptoServiceProvider()

        'Execute CSP
        nCrypto.GetBytes(MyNewGUID)
        ' The provider is local to this method and is disposed as soon as the single fill is done.
        nCrypto.Dispose()

        'Create GUID from returning bytes.
        myGUID = New Guid(MyNewGUID)
        ' Stored in the Guid's default string form. StartRuntime treats an empty value as not yet
        ' created.
        m_InstanceGUID = myGUID.ToString
    End Sub

    'Callback function called by the OPCClient to retrieve the value and quality for the tag path.
    Friend Sub UpdateValues(ByVal FullTagPath As String, _
    ByVal Value As Object, _
    ByVal Quality As Boolean, _
    ByVal TimeStamp As System.DateTime)

        'Exit if runtime has not been started.
        If m_InRuntime = False Then Exit Sub
        ' SetValues performs the move to the UI thread, so this method itself touches no control
        ' state.
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Control.Invoke runs SetFinalValues on the thread that owns the window handle and waits for
    ''' it to finish. Any exception, whether Invoke cannot run because no handle exists or
    ''' SetFinalValues throws, is caught here, and the tag path is handed to
    ''' ModuleOPCSystems.AddRefreshTag.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, _
    ByVal Value As Object, _
    ByVal Quality As Boolean, _
    ByVal TimeStamp As System.DateTime)

        Try
            ' The argument order must match the SetValuesCallback signature: path, value, quality,
            ' timestamp.
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
        End Try
    End Sub

    'This is the callback function that is called by the delegate.
    Private Sub SetFinalValues(ByVal FullTagPath As String, _
ByVal Value As Object, _
ByVal Quality As Boolean, _
ByVal TimeStamp As System.DateTime)

        ' TagType and the typed locals carry the classified value into every property block below.
        ' TagType means something only while Quality is still True after classification. Each
        ' block reads the typed local that matches TagType and ignores the others.
        Dim TagType As UpdateDataTypes

        Dim bValue As Boolean
        Dim f64Value As Double
        Dim s16Value As Short
        Dim s32Value As Integer
        Dim s64Value As Long
        Dim s8Value As SByte
        Dim fValue As Single
        Dim sValue As String
        Dim u16Value As UShort
        Dim u32Value As UInteger
        Dim u64Value As ULong

        Dim u8Value As Byte

        ' Classification runs once per call. Quality is a ByVal copy, so forcing it False here
        ' affects only the blocks in this call, never the caller's variable.
        If Quality = True Then
            ' A Nothing value with good quality is treated as bad for every property bound to the
            ' path.
            If Value Is Nothing Then
                Quality = False
            Else
                ' Types are matched exactly with Is, so any other type, such as Decimal, DateTime
                ' or an array, falls to the final Else and counts as bad quality. The implicit
                ' conversions from Object in each branch compile only with Option Strict Off.
                If Value.GetType Is GetType(Double) Then
                    TagType = UpdateDataTypes.DoubleFloat
                    f64Value = Value
                ElseIf Value.GetType Is GetType(Integer) Then
                    TagType = UpdateDataTypes.IntegerNumber
                    s32Value = Value
                ElseIf Value.GetType Is GetType(Boolean) Then
                    TagType = UpdateDataTypes.LogicalDiscrete
                    bValue = Value
                ElseIf Value.GetType Is GetType(String) Then
                    TagType = UpdateDataTypes.TextString
                    sValue = Value
                ElseIf Value.GetType Is GetType(Long) Then
                    TagType = UpdateDataTypes.LongInteger
                    s64Value = Value
                ElseIf Value.GetType Is GetType(ULong) Then
                    TagType = UpdateDataTypes.ULongInteger
                    u64Value = Value
                ElseIf Value.GetType Is GetType(UInteger) Then
                    TagType = UpdateDataTypes.UIntegerNumber
                    u32Value = Value
                ElseIf Value.GetType Is GetType(Short) Then
                    TagType = UpdateDataTypes.ShortInteger
                    s16Value = Value
                ElseIf Value.GetType Is GetType(UShort) Then
                    TagType = UpdateDataTypes.UShortInteger
                    u16Value = Value
                ElseIf Value.GetType Is GetType(SByte) Then
                    TagType = UpdateDataTypes.SByteInteger
                    s8Value = Value
                ElseIf Value.GetType Is GetType(Byte) Then
                    TagType = UpdateDataTypes.ByteInteger
                    u8Value = Value
                ElseIf Value.GetType Is GetType(Single) Then
                    TagType = UpdateDataTypes.SingleFloat
                    fValue = Value
                Else
                    ' Every property bound to this path shows its bad-quality state for an
                    ' unsupported type, except the timestamp modes of Text and Tag.
                    Quality = False
                End If
            End If
        End If


        ' Each block below tests its own path on its own, so one tag bound to several properties
        ' updates all of them in this call, in the order shown. Write-back is off for the whole
        ' block, so the SelectedIndexChanged events it raises are ignored.
        If m_SelectedIndexTagPath = FullTagPath Then
            m_EnableSetValue = False
            If Quality = True Then
                Try
                    'Try to set the Selected Index
                    Dim LBIndex As Integer

                    ' Stored before any focus check, so the LostFocus handler can apply the newest
                    ' value once the operator leaves the list.
                    m_LastIndexValue = Value
                    m_LastIndexQuality = True
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            m_LastIndexDataType = UpdateDataTypes.DoubleFloat
                            ' Double to Integer uses Visual Basic's round-half-to-even rule: 2.4
                            ' gives 2, 2.5 gives 2 and 3.5 gives 4. Values outside the Integer
                            ' range throw OverflowException into the Catch below.
                            LBIndex = f64Value
                            ' The index moves unless focus suppression is on and the list has
                            ' focus. Every case below repeats this same condition.
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.IntegerNumber
                            m_LastIndexDataType = UpdateDataTypes.IntegerNumber
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                ' An index below -1, or at or above Items.Count, makes the ListBox
                                ' setter throw ArgumentOutOfRangeException, which the Catch below
                                ' handles. An index of -1 clears the selection.
                                Me.SelectedIndex = s32Value
                            End If

                        Case UpdateDataTypes.LogicalDiscrete
                            m_LastIndexDataType = UpdateDataTypes.LogicalDiscrete
                            ' True selects index 1 and False index 0, so a two-item list maps
                            ' directly onto a discrete tag.
                            If bValue = True Then LBIndex = 1 Else LBIndex = 0
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.TextString
                            m_LastIndexDataType = UpdateDataTypes.TextString
                            ' Numeric text is parsed with Convert.ToInt32, which accepts only
                            ' whole-number text. "3" selects index 3, while "2.5" passes IsNumeric
                            ' but makes Convert.ToInt32 throw FormatException and ends in the
                            ' Catch. Non-numeric non-empty text selects 1, and empty text selects
                            ' 0.
                            If IsNumeric(sValue) Then
                                LBIndex = Convert.ToInt32(sValue)
                            ElseIf sValue <> "" Then
                                LBIndex = 1
                            Else
                                LBIndex = 0
                            End If
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.LongInteger
                            ' Long, ULong and UInteger narrow to Integer with overflow checking.
                            ' For example, a Long of 3000000000 throws, and the bad-quality index
                            ' is applied.
                            LBIndex = s64Value
                            m_LastIndexDataType = UpdateDataTypes.LongInteger
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.ULongInteger
                            LBIndex = u64Value
                            m_LastIndexDataType = UpdateDataTypes.ULongInteger
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.UIntegerNumber
                            LBIndex = u32Value
                            m_LastIndexDataType = UpdateDataTypes.UIntegerNumber
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.ShortInteger
                            LBIndex = s16Value
                            m_LastIndexDataType = UpdateDataTypes.ShortInteger
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.UShortInteger
                            LBIndex = u16Value
                            m_LastIndexDataType = UpdateDataTypes.UShortInteger
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.SByteInteger
                            ' SByte -1 clears the selection, while -2 or lower is rejected by the
                            ' ListBox and leads to the bad-quality index.
                            LBIndex = s8Value
                            m_LastIndexDataType = UpdateDataTypes.SByteInteger
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.ByteInteger
                            ' Byte values from 0 to 255 always fit in an Integer, so only indexes
                            ' at or beyond Items.Count fail here.
                            LBIndex = u8Value
                            m_LastIndexDataType = UpdateDataTypes.ByteInteger
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                        Case UpdateDataTypes.SingleFloat
                            m_LastIndexDataType = UpdateDataTypes.SingleFloat
                            ' Single rounds the same way as Double: 1.5 gives 2 and 0.5 gives 0.
                            LBIndex = fValue
                            If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                                Me.SelectedIndex = LBIndex
                            End If

                    End Select
                Catch ex As Exception
                    ' Any exception above, whether an out-of-range index, an overflow or a parse
                    ' failure, falls back to the bad-quality index while still following the focus
                    ' rule. m_LastIndexQuality stays True, so LostFocus later retries the same
                    ' value and falls back the same way.
                    If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                        Me.SelectedIndex = m_SelectedIndexBadQualityIndex
                    End If
                End Try
            Else
                ' Bad quality is recorded too, so LostFocus restores the bad-quality index instead
                ' of an older good value. m_LastIndexDataType keeps the last good type for
                ' write-back.
                m_LastIndexValue = Value
                m_LastIndexQuality = False
                If (m_SelectedIndexDisableUpdateWithFocus = False) Or (m_HasFocus = False) Then
                    Me.SelectedIndex = m_SelectedIndexBadQualityIndex
                End If
            End If
            ' Turned back on only after the selection has settled, so the SelectedIndexChanged
            ' events raised above were already ignored.
            m_EnableSetValue = True
        End If


        If m_TextTagPath = FullTagPath Then
            ' The timestamp branch is taken for every update of this path, even with bad quality
            ' or an unsupported type. A format that throws is ignored, and Text keeps its previous
            ' content.
            If m_TextShowTimeStamp = True Then
                Try
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                If Quality = True Then
                    Try
                        Select Case TagType
                            Case UpdateDataTypes.DoubleFloat
                                ' Double and Single use the float format and every integer type
                                ' uses the integer format. With the default "0.000", 12.0 shows
                                ' "12.000".
                                Me.Text = f64Value.ToString(m_TextFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                Me.Text = s32Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If bValue = True Then
                                    Me.Text = m_TextFormatBooleanTrue
                                Else
                                    Me.Text = m_TextFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                Me.Text = String.Format(m_TextFormatString, sValue)
                            Case UpdateDataTypes.LongInteger
                                Me.Text = s64Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Me.Text = u64Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Text = u32Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Text = s16Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Text = u16Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Text = s8Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Text = u8Value.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                Me.Text = fValue.ToString(m_TextFormatFloat)
                        End Select
                    Catch ex As Exception
                        ' A formatting failure, such as a composite format with unbalanced braces,
                        ' shows the bad-quality text just as bad quality does.
                        Me.Text = m_TextBadQualityText
                    End Try
                Else
                    Me.Text = m_TextBadQualityText
                End If
            End If
        End If


        ' Set only when this call touched one of the five fore-color slots. The priority walk
        ' below runs only then, so unrelated tags never repaint ForeColor.
        Dim ForeColorUpdated As Boolean = False
        If m_ForeColorTagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality = True Then
                ' Quality is marked good before evaluation so the Catch can downgrade it. Truth
                ' rule shared by every slot and by Enabled and Visible: any nonzero number, True,
                ' or any non-empty string counts as true, so the string "0" is true while the
                ' number 0 is false.
                m_ForeColorTagV01Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' An exception during evaluation marks only this slot bad and leaves its last
                    ' stored value as it was.
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                ' Bad quality keeps the stored value from the last good update; only the quality
                ' flag changes.
                m_ForeColorTagV01Quality = False
            End If
        End If

        ' Slots two to five repeat slot one's evaluation against their own path and fields. A path
        ' shared by several slots updates each of them.
        If m_ForeColorV02TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality = True Then
                m_ForeColorTagV02Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV02Quality = False
                End Try
            Else
                m_ForeColorTagV02Quality = False
            End If
        End If

        If m_ForeColorV03TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality = True Then
                m_ForeColorTagV03Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV03Quality = False
                End Try
            Else
                m_ForeColorTagV03Quality = False
            End If
        End If

        If m_ForeColorV04TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality = True Then
                m_ForeColorTagV04Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV04Quality = False
                End Try
            Else
                m_ForeColorTagV04Quality = False
            End If
        End If

        If m_ForeColorV05TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality = True Then
                m_ForeColorTagV05Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV05Quality = False
                End Try
            Else
                m_ForeColorTagV05Quality = False
            End If
        End If

        ' Priority walk over slots 1 to 5 in order. The first configured slot that is bad ends the
        ' walk with the bad-quality color, and the first good and true slot ends it with that
        ' slot's color. Good and false slots pass on to the next slot, and slots with an empty
        ' path are skipped.
        If ForeColorUpdated = True Then
            Dim BadQuality As Boolean
            Dim TrueResults As Boolean = False
            Dim TrueResults02 As Boolean = False
            Dim TrueResults03 As Boolean = False
            Dim TrueResults04 As Boolean = False
            Dim TrueResults05 As Boolean = False
            BadQuality = False
            ' Example: slot 1 good and False, slot 2 unconfigured, slot 3 good and True, slot 4
            ' bad. The walk stops at slot 3, ForeColorV03OPCSystemsTrue is used, and slot 4's bad
            ' quality is never seen.
            If m_ForeColorTagPath <> "" Then
                If m_ForeColorTagV01Quality Then
                    If m_ForeColorTagV01Value Then
                        TrueResults = True
                    End If
                Else
                    ' A bad first slot gives the bad-quality color even if a lower slot is true,
                    ' because each nested check below requires BadQuality to be False.
                    BadQuality = True
                End If
            End If
            ' And, not AndAlso, but both operands are plain Booleans, so the result is the same as
            ' with AndAlso.
            If BadQuality = False And TrueResults = False Then
                If m_ForeColorV02TagPath <> "" Then
                    If m_ForeColorTagV02Quality Then
                        If m_ForeColorTagV02Value Then
                            TrueResults02 = True
                        End If
                    Else
                        BadQuality = True
                    End If
                End If
                If BadQuality = False And TrueResults02 = False Then
                    If m_ForeColorV03TagPath <> "" Then
                        If m_ForeColorTagV03Quality Then
                            If m_ForeColorTagV03Value Then
                                TrueResults03 = True
                            End If
                        Else
                            BadQuality = True
                        End If
                    End If
                    If BadQuality = False And TrueResults03 = False Then
                        If m_ForeColorV04TagPath <> "" Then
                            If m_ForeColorTagV04Quality Then
                                If m_ForeColorTagV04Value Then
                                    TrueResults04 = True
                                End If
                            Else
                                BadQuality = True
                            End If
                        End If
                        If BadQuality = False And TrueResults04 = False Then
                            If m_ForeColorV05TagPath <> "" Then
                                If m_ForeColorTagV05Quality Then
                                    If m_ForeColorTagV05Value Then
                                        TrueResults05 = True
                                    End If
                                Else
                                    BadQuality = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The walk stops at the first bad or true slot, so at most one of BadQuality and the
            ' five TrueResults flags is ever set, and this If chain just maps that flag to a
            ' color.
            If BadQuality = True Then
                Me.ForeColor = m_ForeColorBadQualityColor
            Else
                If TrueResults = True Then
                    Me.ForeColor = m_ForeColorTrue
                ElseIf TrueResults02 = True Then
                    Me.ForeColor = m_ForeColorV02True
                ElseIf TrueResults03 = True Then
                    Me.ForeColor = m_ForeColorV03True
                ElseIf TrueResults04 = True Then
                    Me.ForeColor = m_ForeColorV04True
                ElseIf TrueResults05 = True Then
                    Me.ForeColor = m_ForeColorV05True
                Else
                    ' Reached when every configured slot is good and false.
                    Me.ForeColor = m_ForeColorFalse
                End If
            End If

        End If

        Dim BackColorUpdated As Boolean = False

        ' Back-color slots use the same truth rule and quality handling as the fore-color slots,
        ' storing their results in the background fields.
        If m_BackColorTagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality = True Then
                m_BackgroundTagV01Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                m_BackgroundTagV01Quality = False
            End If
        End If

        ' Slots two to five repeat slot one against their own paths. As with the fore color, a
        ' path shared by several slots updates each of them.
        If m_BackColorV02TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality = True Then
                m_BackgroundTagV02Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                m_BackgroundTagV02Quality = False
            End If
        End If

        If m_BackColorV03TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality = True Then
                m_BackgroundTagV03Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                m_BackgroundTagV03Quality = False
            End If
        End If

        If m_BackColorV04TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality = True Then
                m_BackgroundTagV04Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                m_BackgroundTagV04Quality = False
            End If
        End If

        If m_BackColorV05TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality = True Then
                m_BackgroundTagV05Quality = True
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                m_BackgroundTagV05Quality = False
            End If
        End If

        ' Same walk as the fore-color evaluation, over the background fields, ending in
        ' Me.BackColor. Example: slot 1 unconfigured, slot 2 good and False, slot 3 configured but
        ' not yet reported, so its quality is still False: the result is
        ' m_BackColorBadQualityColor.
        If BackColorUpdated = True Then
            Dim BadQuality As Boolean
            Dim TrueResults As Boolean = False
            Dim TrueResults02 As Boolean = False
            Dim TrueResults03 As Boolean = False
            Dim TrueResults04 As Boolean = False
            Dim TrueResults05 As Boolean = False
            BadQuality = False
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality Then
                    If m_BackgroundTagV01Value Then
                        TrueResults = True
                    End If
                Else
                    BadQuality = True
                End If
            End If
            If BadQuality = False And TrueResults = False Then
                If m_BackColorV02TagPath <> "" Then
                    If m_BackgroundTagV02Quality Then
                        If m_BackgroundTagV02Value Then
                            TrueResults02 = True
                        End If
                    Else
                        BadQuality = True
                    End If
                End If
                If BadQuality = False And TrueResults02 = False Then
                    If m_BackColorV03TagPath <> "" Then
                        If m_BackgroundTagV03Quality Then
                            If m_BackgroundTagV03Value Then
                                TrueResults03 = True
                            End If
                        Else
                            BadQuality = True
                        End If
                    End If
                    If BadQuality = False And TrueResults03 = False Then
                        If m_BackColorV04TagPath <> "" Then
                            If m_BackgroundTagV04Quality Then
                                If m_BackgroundTagV04Value Then
                                    TrueResults04 = True
                                End If
                            Else
                                BadQuality = True
                            End If
                        End If
                        If BadQuality = False And TrueResults04 = False Then
                            If m_BackColorV05TagPath <> "" Then
                                If m_BackgroundTagV05Quality Then
                                    If m_BackgroundTagV05Value Then
                                        TrueResults05 = True
                                    End If
                                Else
                                    BadQuality = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The single bad-quality back color covers a bad result from any slot.
            If BadQuality = True Then
                Me.BackColor = m_BackColorBadQualityColor
            Else
                If TrueResults = True Then
                    Me.BackColor = m_BackColorTrue
                ElseIf TrueResults02 = True Then
                    Me.BackColor = m_BackColorV02True
                ElseIf TrueResults03 = True Then
                    Me.BackColor = m_BackColorV03True
                ElseIf TrueResults04 = True Then
                    Me.BackColor = m_BackColorV04True
                ElseIf TrueResults05 = True Then
                    Me.BackColor = m_BackColorV05True
                Else
                    Me.BackColor = m_BackColorFalse
                End If
            End If

        End If


        ' Enabled follows the shared truth rule: a true value sets Enabled to
        ' EnabledOPCSystemsOnTrue and a false value sets it to the negation. With the default
        ' True, 0.0 disables the list and 0.001 enables it.
        If m_EnabledTagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' Evaluation errors and bad quality both apply
                    ' EnabledOPCSystemsBadQualityEnabled.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                    Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If


        ' Left = Int(value × gain) + offset for each type. Every integer type is widened to Double
        ' first, so the gain multiplies in floating point.
        If m_Location_X_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    ' LocalValue is declared inside the Try and shared by every Case. The Double
                    ' and Single cases multiply their own locals directly.
                    Dim LocalValue As Double
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            Me.Left = Int(f64Value * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.IntegerNumber
                            LocalValue = s32Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.LogicalDiscrete
                            ' True counts as 1, so with gain 200 and offset 50 a True tag puts
                            ' Left at 250 and a False tag at 50.
                            If bValue = True Then LocalValue = 1 Else LocalValue = 0
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.TextString
                            If IsNumeric(sValue) Then
                                LocalValue = Convert.ToDouble(sValue)
                            ElseIf sValue <> "" Then
                                LocalValue = 1
                            Else
                                LocalValue = 0
                            End If
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.LongInteger
                            LocalValue = s64Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.ULongInteger
                            LocalValue = u64Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.UIntegerNumber
                            LocalValue = u32Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.ShortInteger
                            LocalValue = s16Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.UShortInteger
                            LocalValue = u16Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.SByteInteger
                            LocalValue = s8Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.ByteInteger
                            LocalValue = u8Value
                            Me.Left = Int(LocalValue * m_Location_X_Gain) + m_Location_X_Offset

                        Case UpdateDataTypes.SingleFloat
                            Me.Left = Int(fValue * m_Location_X_Gain) + m_Location_X_Offset

                    End Select
                Catch ex As Exception
                    ' A result outside the Integer range throws when assigned to Left and falls
                    ' back to the bad-quality position.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                    Me.Left = m_Location_X_BadQualityPosition
            End If
        End If


        ' Top uses the same per-type conversion, truth values and text parsing as Left, with the Y
        ' gain, offset and fallback.
        If m_Location_Y_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Dim LocalValue As Double
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            Me.Top = Int(f64Value * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.IntegerNumber
                            LocalValue = s32Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then LocalValue = 1 Else LocalValue = 0
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.TextString
                            If IsNumeric(sValue) Then
                                LocalValue = Convert.ToDouble(sValue)
                            ElseIf sValue <> "" Then
                                LocalValue = 1
                            Else
                                LocalValue = 0
                            End If
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.LongInteger
                            LocalValue = s64Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.ULongInteger
                            LocalValue = u64Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.UIntegerNumber
                            LocalValue = u32Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.ShortInteger
                            LocalValue = s16Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.UShortInteger
                            LocalValue = u16Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.SByteInteger
                            LocalValue = s8Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.ByteInteger
                            LocalValue = u8Value
                            Me.Top = Int(LocalValue * m_Location_Y_Gain) + m_Location_Y_Offset

                        Case UpdateDataTypes.SingleFloat
                            Me.Top = Int(fValue * m_Location_Y_Gain) + m_Location_Y_Offset

                    End Select
                Catch ex As Exception
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                    Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If


        ' Width uses the same conversions with the width gain and offset. An exception while
        ' setting Width falls back to m_Size_Width_BadQualityWidth.
        If m_Size_Width_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Dim LocalValue As Double
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            Me.Width = Int(f64Value * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.IntegerNumber
                            LocalValue = s32Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then LocalValue = 1 Else LocalValue = 0
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.TextString
                            If IsNumeric(sValue) Then
                                LocalValue = Convert.ToDouble(sValue)
                            ElseIf sValue <> "" Then
                                LocalValue = 1
                            Else
                                LocalValue = 0
                            End If
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.LongInteger
                            LocalValue = s64Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.ULongInteger
                            LocalValue = u64Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.UIntegerNumber
                            LocalValue = u32Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.ShortInteger
                            LocalValue = s16Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.UShortInteger
                            LocalValue = u16Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.SByteInteger
                            LocalValue = s8Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.ByteInteger
                            LocalValue = u8Value
                            Me.Width = Int(LocalValue * m_Size_Width_Gain) + m_Size_Width_Offset

                        Case UpdateDataTypes.SingleFloat
                            Me.Width = Int(fValue * m_Size_Width_Gain) + m_Size_Width_Offset

                    End Select
                Catch ex As Exception
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                    Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If

        ' Height uses the same conversions with the height gain and offset, and falls back to
        ' m_Size_Height_BadQualityHeight.
        If m_Size_Height_TagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Dim LocalValue As Double
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            Me.Height = Int(f64Value * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.IntegerNumber
                            LocalValue = s32Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then LocalValue = 1 Else LocalValue = 0
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.TextString
                            If IsNumeric(sValue) Then
                                LocalValue = Convert.ToDouble(sValue)
                            ElseIf sValue <> "" Then
                                LocalValue = 1
                            Else
                                LocalValue = 0
                            End If
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.LongInteger
                            LocalValue = s64Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.ULongInteger
                            LocalValue = u64Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.UIntegerNumber
                            LocalValue = u32Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.ShortInteger
                            LocalValue = s16Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.UShortInteger
                            LocalValue = u16Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.SByteInteger
                            LocalValue = s8Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.ByteInteger
                            LocalValue = u8Value
                            Me.Height = Int(LocalValue * m_Size_Height_Gain) + m_Size_Height_Offset

                        Case UpdateDataTypes.SingleFloat
                            Me.Height = Int(fValue * m_Size_Height_Gain) + m_Size_Height_Offset

                    End Select
                Catch ex As Exception
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                    Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If

        ' Tag updates mirror the Text block: timestamp mode ignores quality and type, and a
        ' failing timestamp format leaves Tag unchanged.
        If m_TagTagPath = FullTagPath Then
            If m_TagShowTimeStamp = True Then
                Try
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                If Quality = True Then
                    Try
                        Select Case TagType
                            Case UpdateDataTypes.DoubleFloat
                                Me.Tag = f64Value.ToString(m_TagFormatFloat)

                            Case UpdateDataTypes.IntegerNumber
                                Me.Tag = s32Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.LogicalDiscrete
                                If bValue = True Then
                                    Me.Tag = m_TagFormatBooleanTrue
                                Else
                                    Me.Tag = m_TagFormatBooleanFalse
                                End If

                            Case UpdateDataTypes.TextString
                                ' Strings are stored in Tag exactly as received; there is no Tag
                                ' version of TextOPCSystemsFormatString.
                                Me.Tag = sValue

                            Case UpdateDataTypes.LongInteger
                                Me.Tag = s64Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.ULongInteger
                                Me.Tag = u64Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.UIntegerNumber
                                Me.Tag = u32Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.ShortInteger
                                Me.Tag = s16Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.UShortInteger
                                Me.Tag = u16Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.SByteInteger
                                Me.Tag = s8Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.ByteInteger
                                Me.Tag = u8Value.ToString(m_TagFormatInteger)

                            Case UpdateDataTypes.SingleFloat
                                Me.Tag = fValue.ToString(m_TagFormatFloat)

                        End Select
                    Catch ex As Exception
                        ' A numeric format that throws stores the bad-quality text, the same as
                        ' bad quality.
                        Me.Tag = m_TagBadQualityText
                    End Try
                Else
                        Me.Tag = m_TagBadQualityText
                End If
            End If
        End If


        ' Visible follows the shared truth rule with VisibleOPCSystemsOnTrue as the polarity. With
        ' the default True, a non-empty string shows the list and an empty string hides it.
        If m_VisibleTagPath = FullTagPath Then
            If Quality = True Then
                Try
                    Select Case TagType
                        Case UpdateDataTypes.DoubleFloat
                            If f64Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If s32Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If bValue = True Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If sValue <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If s64Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If u64Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If u32Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If s16Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If u16Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If s8Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If u8Value <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If fValue <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                        ' Evaluation errors and bad quality both apply
                        ' VisibleOPCSystemsBadQualityVisible.
                        Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                    Me.Visible = m_VisibleBadQualityVisible
            End If
        End If
    End Sub


    ''' <summary>
    ''' Collects the non-empty paths in a fixed order: selected index, text, back-color slot 1,
    ''' enabled, fore-color slot 1, X, Y, width, height, Tag, visible, then back-color slots 2 to 5
    ''' and fore-color slots 2 to 5. Duplicates are kept, so a path bound to two properties appears
    ''' twice.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' An upper bound of -1 gives a zero-length array, which StartRuntime checks with
        ' GetLength(0) to decide whether to register.
        Dim TagPaths(-1) As String

        'Check each property that has a tag path and see if it has been entered by the user.
        'If there is a tag path then add it to the array.
        If m_SelectedIndexTagPath <> "" Then
            ' ReDim Preserve to the current length raises the upper bound by one. For example,
            ' length 2 (bounds 0 to 1) becomes length 3, and the next line fills the new element
            ' at index 2.
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_SelectedIndexTagPath
        End If

        If m_TextTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_TextTagPath
        End If

        If m_BackColorTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_BackColorTagPath
        End If

        If m_EnabledTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_EnabledTagPath
        End If

        If m_ForeColorTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_ForeColorTagPath
        End If

        If m_Location_X_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Location_X_TagPath
        End If

        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Location_Y_TagPath
        End If

        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Size_Width_TagPath
        End If

        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_Size_Height_TagPath
        End If

        If m_TagTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_TagTagPath
        End If

        If m_VisibleTagPath <> "" Then
            ReDim Preserve TagPaths(TagPaths.GetLength(0))
            TagPaths(TagPaths.GetLength(0) - 1) = m_VisibleTagPath
        End If


        'Add the other Backcolor Tagpaths.
        If m_BackColorV02TagPath <> "" Then
            ' Back-color slots 2 to 5 come after all the single-slot properties, so their paths
            ' appear later in the list than slot 1's.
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

        'Add the other Forecolor Tagpaths.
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

        'Return array with list of tagpaths.
        Return TagPaths
    End Function


    ''' <summary>
    ''' The flag set here is what lets SelectedIndexChanged write back, and it also enables focus
    ''' suppression of incoming index values.
    ''' </summary>
    Private Sub OPCControlsListBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        m_HasFocus = True
    End Sub

    ''' <summary>
    ''' When the operator leaves the list, the last tag value received is applied again. A selection
    ''' that was suppressed or changed while the list had focus therefore returns to the tag's
    ''' stored state.
    ''' </summary>
    Private Sub OPCControlsListBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Dim LastValueDoubleFloat As Double = 0
        Dim LastValueInteger As Integer = 0
        Dim LastValueBoolean As Boolean = False
        Dim LastValueString As String = ""

        ' Cleared before the selection is set, so the SelectedIndexChanged raised below exits at
        ' its focus check and nothing is written back.
        m_HasFocus = False
        ' Runs only when a selected-index path is configured; otherwise the operator's selection
        ' is left alone.
        If m_SelectedIndexTagPath <> "" Then
            If m_LastIndexQuality = True Then
                Try
                    'Try to set the Selected Index
                    If m_LastIndexValue.GetType Is LastValueDoubleFloat.GetType Then
                        ' Double converts to Integer with Visual Basic's rounding, matching
                        ' SetFinalValues: 2.5 gives 2 and 2.6 gives 3.
                        LastValueDoubleFloat = m_LastIndexValue
                        LastValueInteger = LastValueDoubleFloat
                        MyBase.SelectedIndex = LastValueInteger
                    ElseIf m_LastIndexValue.GetType Is LastValueInteger.GetType Then
                        LastValueInteger = m_LastIndexValue
                        MyBase.SelectedIndex = LastValueInteger
                    ElseIf m_LastIndexValue.GetType Is LastValueBoolean.GetType Then
                        LastValueBoolean = m_LastIndexValue
                        If LastValueBoolean = True Then LastValueInteger = 1 Else LastValueInteger = 0
                        MyBase.SelectedIndex = LastValueInteger
                    ElseIf m_LastIndexValue.GetType Is LastValueString.GetType Then
                        ' Strings follow the same rules as SetFinalValues: whole-number text
                        ' selects that index, other non-empty text selects 1, and empty text
                        ' selects 0. Text like "2.5" throws and ends in the Catch.
                        LastValueString = m_LastIndexValue
                        If IsNumeric(LastValueString) Then
                            LastValueInteger = Convert.ToInt32(LastValueString)
                        ElseIf LastValueString <> "" Then
                            LastValueInteger = 1
                        Else
                            LastValueInteger = 0
                        End If
                        MyBase.SelectedIndex = LastValueInteger
                    Else
                        ' Every other stored type, such as Long, Short, Byte or Single, goes
                        ' through Convert.ToInt32. It rounds Single to the nearest integer and
                        ' throws OverflowException for values outside the Integer range.
                        LastValueInteger = Convert.ToInt32(m_LastIndexValue)
                        MyBase.SelectedIndex = LastValueInteger
                    End If

                Catch ex As Exception
                    ' Any failure, including an index the ListBox rejects, applies the bad-quality
                    ' index.
                    MyBase.SelectedIndex = m_SelectedIndexBadQualityIndex
                End Try
            Else
                ' Reached after a bad last update, or when no update has arrived yet, because
                ' m_LastIndexQuality starts False; both cases show the bad-quality index.
                MyBase.SelectedIndex = m_SelectedIndexBadQualityIndex
            End If
        End If      'If m_SelectedIndexTagPath <> "" Then
    End Sub

    ''' <summary>
    ''' Writes the operator's new selection to the selected-index tag.
    ''' </summary>
    Private Sub OPCControlsListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged
        ' Exits for program-driven changes, since m_EnableSetValue is False during tag updates and
        ' after a path change. It also exits for any change made without focus, such as the
        ' LostFocus replay.
        If m_EnableSetValue = False Or m_HasFocus = False Then Exit Sub

        If m_SetValue = True And m_SelectedIndexTagPath <> "" Then
            Dim SetValueValid As Boolean = False
            ' The target is always the same path that drives the selection, so a successful write
            ' normally comes back through SetFinalValues as the new index.
            Dim SetValueTagPath As String = m_SelectedIndexTagPath
            Dim SetValueValue As Object

            Try
                ' Picks the .NET type of the last good value, so the written value matches the
                ' tag's type. Before any good value arrives, NotSet goes to Case Else and a Double
                ' is written.
                Select Case m_LastIndexDataType
                    Case UpdateDataTypes.DoubleFloat
                        Dim SetDoubleFloat As Double
                        ' With no selection, SelectedIndex -1 is written as -1.0 here and as -1
                        ' for the other signed types.
                        SetDoubleFloat = MyBase.SelectedIndex
                        SetValueValue = SetDoubleFloat
                        SetValueValid = True

                    Case UpdateDataTypes.IntegerNumber
                        Dim SetInteger As Integer
                        SetInteger = MyBase.SelectedIndex
                        SetValueValue = SetInteger
                        SetValueValid = True

                    Case UpdateDataTypes.LogicalDiscrete
                        Dim Setboolean As Boolean
                        ' Index 0 and -1 both write False, and any index above 0 writes True, so a
                        ' list with more than two items still writes only a Boolean.
                        If MyBase.SelectedIndex > 0 Then
                            Setboolean = True
                            SetValueValue = Setboolean
                            SetValueValid = True
                        Else
                            Setboolean = False
                            SetValueValue = Setboolean
                            SetValueValid = True
                        End If


                    Case UpdateDataTypes.TextString
                        ' Writes the index as text, so index 3 becomes "3", which SetFinalValues
                        ' parses back to index 3 when the tag reports it.
                        Dim Setstring As String = MyBase.SelectedIndex.ToString
                        SetValueValue = Setstring
                        SetValueValid = True

                    Case UpdateDataTypes.LongInteger
                        Dim SetLongInteger As Long
                        SetLongInteger = MyBase.SelectedIndex
                        SetValueValue = SetLongInteger
                        SetValueValid = True

                    Case UpdateDataTypes.ULongInteger
                        Dim SetULongInteger As ULong
                        ' Converting -1 to ULong throws OverflowException. The Catch below reports
                        ' it to the operator, and nothing is written. The same holds for the
                        ' UInteger, UShort and Byte cases, and for SByte above 127.
                        SetULongInteger = MyBase.SelectedIndex
                        SetValueValue = SetULongInteger
                        SetValueValid = True

                    Case UpdateDataTypes.UIntegerNumber
                        Dim SetUInteger As UInteger
                        SetUInteger = MyBase.SelectedIndex
                        SetValueValue = SetUInteger
                        SetValueValid = True

                    Case UpdateDataTypes.ShortInteger
                        ' Short holds every index up to 32767; a larger index makes the conversion
                        ' throw before anything is written.
                        Dim SetShortInteger As Short
                        SetShortInteger = MyBase.SelectedIndex
                        SetValueValue = SetShortInteger
                        SetValueValid = True

                    Case UpdateDataTypes.UShortInteger
                        Dim SetUShortInteger As UShort
                        SetUShortInteger = MyBase.SelectedIndex
                        SetValueValue = SetUShortInteger
                        SetValueValid = True

                    Case UpdateDataTypes.SByteInteger
                        Dim SetSByteInteger As SByte
                        SetSByteInteger = MyBase.SelectedIndex
                        SetValueValue = SetSByteInteger
                        SetValueValid = True

                    Case UpdateDataTypes.ByteInteger
                        Dim SetByteInteger As Byte
                        SetByteInteger = MyBase.SelectedIndex
                        SetValueValue = SetByteInteger
                        SetValueValid = True

                    Case UpdateDataTypes.SingleFloat
                        Dim SetSingleFloat As Single
                        SetSingleFloat = MyBase.SelectedIndex
                        SetValueValue = SetSingleFloat
                        SetValueValid = True

                    ' Covers NotSet, the only value of m_LastIndexDataType without its own case.
                    Case Else
                        Dim SetDefault As Double
                        SetDefault = MyBase.SelectedIndex
                        SetValueValue = SetDefault
                        SetValueValid = True
                End Select

                ' One-element parallel arrays: the path at index 0 pairs with the value at index
                ' 0, the shape both WriteTags overloads take.
                If SetValueValid Then
                    Dim SetValueTagPaths(0) As String
                    Dim SetValueValues(0) As Object
                    SetValueTagPaths(0) = SetValueTagPath
                    SetValueValues(0) = SetValueValue

                    If m_SetValueOperatorEvent Then
                        Dim SetValueOperatorEventDescriptions(0) As String
                        Dim SetValueOperatorEventPriorities(0) As Integer
                        Dim SetValueOperatorEventGroups(0) As String
                        SetValueOperatorEventDescriptions(0) = m_SetValueOperatorEventDescription
                        SetValueOperatorEventPriorities(0) = m_SetValueOperatorEventPriority
                        SetValueOperatorEventGroups(0) = m_SetValueOperatorEventGroup
                        ' The operator-event overload receives the three event arrays together
                        ' with the positional False, Nothing and True arguments and the trailing
                        ' empty strings exactly as written. Keep this order when editing, because
                        ' the arguments are matched by position only.
                        ModuleOPCSystems.WriteTags(SetValueTagPaths, SetValueValues, _
                         False, Nothing, True, SetValueOperatorEventDescriptions, _
                         SetValueOperatorEventPriorities, SetValueOperatorEventGroups, "", "")
                    Else
                        ' Without operator events, only the path and value arrays and the two
                        ' trailing empty strings are passed.
                        ModuleOPCSystems.WriteTags(SetValueTagPaths, SetValueValues, "", "")
                    End If
                End If

            Catch ex As Exception
                ' Any failure, whether from a narrowing conversion above or from WriteTags itself,
                ' is shown to the operator as a warning that names the tag path. The selection on
                ' screen stays as the operator chose it.
                System.Windows.Forms.MessageBox.Show("The selection could not be written to " & SetValueTagPath & "." & vbCrLf & ex.Message, "Write Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End Try
        End If
    End Sub



End Class
