Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Security.Cryptography

''' <summary>
''' A PictureBox that follows live tag values. Each bindable property (Text, Tag, ForeColor,
''' BackColor, Enabled, Visible, Left, Top, Width, Height) has its own tag path, and an empty path
''' means that property is left alone. ForeColor and BackColor each have five tag paths checked in
''' priority order. Every value arrives through UpdateValues and is applied on the UI thread by
''' SetFinalValues.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.PictureBox))> Public Class OPCControlsPictureBox
    Inherits System.Windows.Forms.PictureBox

    ''' <summary>
    ''' InitializeComponent must run before Init. Init is what creates the instance GUID and makes
    ''' the first registration attempt.
    ''' </summary>
    Public Sub New()
        ' The PictureBox base constructor runs before anything else, so InitializeComponent and
        ' Init both work on a fully built control whose own state already exists.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init()
    End Sub

#Region " Custom Properties "

    ''' <summary>
    ''' The connection is always synchronous. DefaultValue True matches the getter, so the designer
    ''' never writes this property to the form code.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("SyncConnection property always enabled.")> _
    <DefaultValue(True)> _
    Public Property SyncConnection() As Boolean
        Get
            ' The getter always returns True, whatever was assigned.
            Return True
        End Get
        Set(ByVal value As Boolean)
            'Property not changeable.  Always Synchronous connection
        End Set
    End Property

#Region " Text Properties "

    ''' <summary>
    ''' Stays empty until CreateNewGUID runs in Init. StartRuntime refuses to register while it is
    ''' empty.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' True only after a registration with at least one path. Dispose reads it to decide whether to
    ''' call RemoveControlGUID.
    ''' </summary>
    Private m_InRuntime As Boolean
    ''' <summary>
    ''' An empty path means Text is not bound. ListOfTagPaths leaves it out of the registration
    ''' list, and SetFinalValues changes Text only when an update's FullTagPath equals this string.
    ''' </summary>
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Shown while the Text tag is unknown or bad, and right after the Text path changes at run
    ''' time until the first value arrives.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' A custom numeric format used for both Double and Single values written to Text. With
    ''' "0.000", 2.5 gives "2.500". With "0.0", 2.46 gives "2.5", because ToString rounds to the
    ''' digits the format shows.
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    ''' <summary>
    ''' A single custom numeric format shared by all eight integral types. With "0", -7 gives "-7".
    ''' With "000", 7 gives "007", because each zero forces a digit.
    ''' </summary>
    Private m_TextFormatInteger As String = "0"
    ''' <summary>
    ''' Written to Text as it is when the tag delivers a Boolean True. No format call is applied, so
    ''' braces or digits in it have no special meaning.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    ''' <summary>
    ''' The counterpart of the True text, written as it is for a Boolean False. A numeric 0 does not
    ''' use it; zero is formatted as a number.
    ''' </summary>
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' {0} is replaced by the string value; text around it is kept as typed.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    ''' <summary>
    ''' False by default, so Text receives the formatted value. When True, SetFinalValues writes
    ''' only the update's timestamp and never looks at the value for Text.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' "/" and ":" in a custom date format are replaced by the current culture's separators.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    ''' <summary>
    ''' The Editor attribute makes the property grid open OPCControlsTagPathEditor for this
    ''' property. DefaultValue("") keeps an unbound path out of the generated form code.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Text Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property TextOPCSystems_Tag() As String
        Get
            ' Returns the path exactly as assigned. Nothing is trimmed or validated, so a path
            ' with a stray space is a different path that never equals an update's FullTagPath.
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display. Assigning the same path again leaves
            ' the current text.
            If Value <> m_TextTagPath Then
                ' In the designer, the Text the user typed is left untouched, so a form being
                ' designed gets no bad-quality placeholder written into its Text.
                If IsDesignerHosted() = False Then
                    ' Until the first update for the new path arrives, the control shows the
                    ' bad-quality text instead of a value from the old tag.
                    Me.Text = m_TextBadQualityText
                End If
            End If
            ' Stored even when the value is unchanged, and StartRuntime runs in both cases.
            ' Assigning the same path again therefore still re-registers the complete list of
            ' bound paths.
            m_TextTagPath = Value
            ' Re-registers with the full set of bound paths, including this new one.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' This text is written on bad or unsupported quality, when formatting throws, and at once when
    ''' the Text path changes at run time. In timestamp mode it is not used at all.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> _
    <DefaultValue("?????")> _
    Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Any string is accepted, including an empty one, which empties Text whenever the tag
            ' is bad. The new text applies from the next bad or failed update.
            m_TextBadQualityText = Value
            ' Changing only the presentation still calls StartRuntime. The new text is used from
            ' the next update; the display does not change right away.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Only Double and Single values use this format. Every integral value goes through
    ''' TextOPCSystemsFormatInteger instead, so a format with decimals here never affects an Integer
    ''' tag.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> _
    <DefaultValue("0.000")> _
    Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Nothing is checked when the format is stored. A format that Double.ToString rejects,
            ' such as "D", which is valid only for integral types, throws later in SetFinalValues,
            ' and the Catch there writes the bad-quality text instead.
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used alike for Integer, Long, ULong, UInteger, Short, UShort, SByte and Byte values. None of
    ''' these is widened to Double before formatting.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> _
    <DefaultValue("0")> _
    Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            ' Any .NET numeric format string passes through unchanged. For example, "X" gives
            ' hexadecimal, so 255 becomes "FF", and "N0" adds group separators in the current
            ' culture.
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used only when the tag delivers a real Boolean. A numeric 1 is an Integer and is formatted
    ''' as a number, not replaced by this text.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> _
    <DefaultValue("True")> _
    Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Like every format setting, this changes nothing at once. The next Boolean update for
            ' the Text path picks it up.
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used only for a Boolean False from the tag.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> _
    <DefaultValue("False")> _
    Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            ' Stored and then followed by a full re-registration, as with every setter in this
            ' class.
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Applied only to String values. Numeric and Boolean values ignore it, so its surrounding text
    ''' does not appear around a number.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
    <DefaultValue("{0}")> _
    Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            ' The value goes straight into String.Format as the format, so literal braces must be
            ' doubled: "{{{0}}}" with "A" gives "{A}", while "{A}" alone would throw and produce
            ' the bad-quality text.
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Show Date and Time of value instead of value in Text property")> _
    <DefaultValue(False)> _
    Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            ' Setting this does not rewrite Text. The next update for the Text path decides
            ' whether a value or a timestamp is written.
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default includes milliseconds ("fff"), so two updates within the same second can still
    ''' be told apart in the text.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
    <DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
     Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Any standard or custom DateTime format is accepted. For example, a time of
            ' 14:05:09.250 with "HH:mm" gives "14:05". An invalid format fails only when the next
            ' timestamp is formatted, and Text then keeps its old contents.
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " BackColor Properties "
    ''' <summary>
    ''' The colour fields are typed Object but only ever hold a Color, from their initializers or
    ''' the Color-typed setters. Assigning them to BackColor converts at run time.
    ''' </summary>
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' The default True colour for BackColor level 1. It is the same Lime that
    ''' ShouldSerializeBackColorOPCSystemsTrue compares with, so the two must stay alike.
    ''' </summary>
    Private m_BackColorTrue As Object = System.Drawing.Color.Lime
    ''' <summary>
    ''' Used only when every bound BackColor level is good and False. Any True level or any bad
    ''' level reached first in the scan takes precedence.
    ''' </summary>
    Private m_BackColorFalse As Object = System.Drawing.Color.Red
    ''' <summary>
    ''' One colour serves all five BackColor levels. Every BackColor path setter also writes it
    ''' directly when a path changes at run time.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = System.Drawing.Color.Yellow

    ''' <summary>
    ''' This follows the same Editor and DefaultValue pattern as the Text path. The setter also
    ''' clears the level-1 quality flag, which the Text setter has no counterpart for.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Assigning the same path again keeps both the current BackColor and the stored
            ' level-1 flags.
            If Value <> m_BackColorTagPath Then
                If IsDesignerHosted() = False Then
                    ' The bad-quality colour is shown until the new path delivers a value.
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Without this, the next render would use the previous tag's flags for level 1
                    ' until its first update.
                    m_BackgroundTagV01Quality = False
                End If
            End If
            ' Stored unconditionally, then followed by a full re-registration of every bound path.
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The designer finds this method by name. Returning False keeps the default Lime out of the
    ''' generated form code. Color.Equals also compares whether the colour is named, so a custom
    ''' colour with Lime's ARGB still counts as different and is written.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        Return Not m_BackColorTrue.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' There is no DefaultValue attribute here; the ShouldSerialize method above takes its place.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorOPCSystems_Tag value is True")> _
    Public Property BackColorOPCSystemsTrue() As System.Drawing.Color
        Get
            ' The Object field holds a boxed Color, which is converted back to Color when returned
            ' through this Color-typed property.
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Only the field changes here. BackColor itself is recomputed on the next update for
            ' any BackColor path.
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' This is the same test as for the True colour, but against Red, the initializer of
    ''' m_BackColorFalse. If the two named different colours, an untouched control would write the
    ''' default into form code.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        Return Not m_BackColorFalse.Equals(System.Drawing.Color.Red)
    End Function

    <Category("OPC Systems")> _
    <Description("BackColor when BackColorOPCSystems_Tag value is False")> _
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
    ''' Compares with Yellow, the initializer of m_BackColorBadQualityColor, so an unchanged
    ''' bad-quality colour is left out of form code.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_BackColorBadQualityColor.Equals(System.Drawing.Color.Yellow)
    End Function

    <Category("OPC Systems")> _
    <Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
    Public Property BackColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Every BackColor level shares this colour, so changing it changes the bad-quality
            ' look of all five levels at once, from the next BackColor update.
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Enabled Properties "
    ''' <summary>
    ''' An empty path leaves Enabled out of the registration list. The OnTrue and bad-quality
    ''' settings matter only once a path is set.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' True means the control stays enabled while the Enabled tag is unknown or bad.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' Decides whether a true value enables or disables the control. A false value always gives the
    ''' opposite.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True


    ''' <summary>
    ''' Follows the same Editor and DefaultValue pattern as the other tag paths. The setter applies
    ''' the bad-quality state immediately on a real change.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Enabled Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a different path applies the bad-quality Enabled state. Assigning the same path
            ' again leaves Enabled as it is.
            If Value <> m_EnabledTagPath Then
                If IsDesignerHosted() = False Then
                    ' On a path change, the bad-quality enabled state is applied right away. No
                    ' quality flag is kept, because Enabled is set directly on each update.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End If
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    <DefaultValue(True)> _
    Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' This is also the state the Catch in SetFinalValues applies when an Enabled update
            ' throws, not only the state for bad quality.
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable PictureBox when EnabledOPCSystems_Tag is False.")> _
    <DefaultValue(True)> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' Changing the mapping does not flip Enabled at once. The current state stays until
            ' the next good update for the Enabled path is mapped with the new setting.
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " ForeColor Properties "
    ''' <summary>
    ''' The level-1 ForeColor path. Levels 2 to 5 keep their paths and True colours in fields
    ''' declared near the end of the class, next to the level flags.
    ''' </summary>
    Private m_ForeColorTagPath As System.String = ""
    ''' <summary>
    ''' ForeColor defaults: DarkGreen when True, DarkRed when False, Gray when bad. Levels 2 to 5
    ''' also default to DarkGreen.
    ''' </summary>
    Private m_ForeColorTrue As Object = System.Drawing.Color.DarkGreen
    ''' <summary>
    ''' Used only when every bound ForeColor level is good and False.
    ''' </summary>
    Private m_ForeColorFalse As Object = System.Drawing.Color.DarkRed
    ''' <summary>
    ''' Shared by all five ForeColor levels. Each ForeColor path setter also applies it directly
    ''' when its path changes at run time.
    ''' </summary>
    Private m_ForeColorBadQualityColor As Object = System.Drawing.Color.Gray

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property ForeColorOPCSystems_Tag() As System.String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As System.String)
            ' Only a different path resets ForeColor and the level-1 flag. Assigning the same path
            ' again keeps both.
            If Value <> m_ForeColorTagPath Then
                If IsDesignerHosted() = False Then
                    ' The bad-quality colour is shown until the new ForeColor path reports.
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Marks level 1 as not yet known, so the render treats it as bad until its
                    ' first update.
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' DarkGreen here must match the initializer of m_ForeColorTrue, or an unchanged control would
    ''' still write the colour into form code.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        Return Not m_ForeColorTrue.Equals(System.Drawing.Color.DarkGreen)
    End Function

    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
    Public Property ForeColorOPCSystemsTrue() As System.Drawing.Color
        Get
            ' Returns the boxed field converted to Color.
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Only the field changes. ForeColor is recomputed on the next update for any ForeColor
            ' path.
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        ' Compares with DarkRed, the initializer of m_ForeColorFalse.
        Return Not m_ForeColorFalse.Equals(System.Drawing.Color.DarkRed)
    End Function

    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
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
        ' Compares with Gray, the initializer of m_ForeColorBadQualityColor.
        Return Not m_ForeColorBadQualityColor.Equals(System.Drawing.Color.Gray)
    End Function

    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
    Public Property ForeColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Changing this alters the bad-quality look of all five ForeColor levels at once, from
            ' the next ForeColor update.
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " BackColor Properties v02 "
    ''' <summary>
    ''' The second-priority BackColor path. The render consults it only when level 1 is unbound, or
    ''' is good and False.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    ''' <summary>
    ''' Lime, like level 1, so with default colours every True level paints the same background and
    ''' only a changed colour shows which level won.
    ''' </summary>
    Private m_BackColorV02True As Object = System.Drawing.Color.Lime

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Every BackColor level shares the level-1 bad-quality colour; no level has its own.
            If Value <> m_BackColorV02TagPath Then
                ' Same guard as level 1, so a form being designed never receives the bad-quality
                ' colour from a path change.
                If IsDesignerHosted() = False Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Marks this level as not yet known. Until its first update, it forces the
                    ' bad-quality colour whenever the scan reaches it.
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Level defaults match the level-1 True colour, Lime, so an unchanged level is not written to
    ''' form code.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return Not m_BackColorV02True.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' This colour appears only if level 1 is unbound, or is good and False, and level 2 is good
    ''' and True.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Only the field changes. The background is repainted on the next BackColor update.
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " BackColor Properties v03 "
    ''' <summary>
    ''' The third-priority BackColor path, consulted only when levels 1 and 2 are each unbound, or
    ''' good and False.
    ''' </summary>
    Private m_BackColorV03TagPath As String = ""
    ''' <summary>
    ''' Lime by default, matching the other BackColor levels and the compare in its ShouldSerialize
    ''' method.
    ''' </summary>
    Private m_BackColorV03True As Object = System.Drawing.Color.Lime

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' A different path resets the shown colour and the level-3 quality flag. Assigning the
            ' same path again does neither.
            If Value <> m_BackColorV03TagPath Then
                If IsDesignerHosted() = False Then
                    ' Level 3 writes the level-1 bad-quality colour too.
                    Me.BackColor = m_BackColorBadQualityColor
                    ' From here until its first update, level 3 counts as bad whenever the scan
                    ' reaches it.
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        ' Compared with Lime, the initializer of m_BackColorV03True.
        Return Not m_BackColorV03True.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' Applies when levels 1 and 2 are unbound, or good and False, and level 3 is good and True.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " BackColor Properties v04 "
    ''' <summary>
    ''' The fourth-priority BackColor path, consulted only past three levels that are unbound, or
    ''' good and False.
    ''' </summary>
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = System.Drawing.Color.Lime

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' The same reset as for levels 2 and 3, for level 4. Assigning the same path again
            ' changes nothing.
            If Value <> m_BackColorV04TagPath Then
                If IsDesignerHosted() = False Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Level 4 now counts as bad until its first update arrives.
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        ' Compared with Lime, the level-4 initializer.
        Return Not m_BackColorV04True.Equals(System.Drawing.Color.Lime)
    End Function

    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " BackColor Properties v05 "
    ''' <summary>
    ''' The fifth and lowest-priority BackColor path. The scan reaches it only when every higher
    ''' level is unbound, or good and False.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = System.Drawing.Color.Lime

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a different path resets the colour and the level-5 flag.
            If Value <> m_BackColorV05TagPath Then
                If IsDesignerHosted() = False Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Level 5 now counts as bad until its first update. It shows only if every
                    ' higher level is unbound, or good and False.
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        ' Compared with Lime, the level-5 initializer.
        Return Not m_BackColorV05True.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' If level 5 is also good and False, the render falls through to the BackColorOPCSystemsFalse
    ''' colour.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV05OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " ForeColor Properties v02 "

    ''' <summary>
    ''' The ForeColor level-2 path. Its backing field and True colour are declared near the end of
    ''' the class, with the level flags.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property ForeColorV02OPCSystems_Tag() As System.String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As System.String)
            ' The ForeColor levels share the level-1 bad-quality colour, in the same way as
            ' BackColor.
            If Value <> m_ForeColorV02TagPath Then
                If IsDesignerHosted() = False Then
                    ' Writes the shared level-1 bad-quality ForeColor.
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Until this level's first update, the render treats it as bad whenever the
                    ' scan reaches it.
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Compared with DarkGreen, the same default as the level-1 True colour.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV02True.Equals(System.Drawing.Color.DarkGreen)
    End Function

    ''' <summary>
    ''' Used only when level 1 is unbound, or good and False, and level 2 is good and True.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Only the field changes. ForeColor is recomputed on the next ForeColor update.
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " ForeColor Properties v03 "

    ''' <summary>
    ''' The third-priority ForeColor path.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property ForeColorV03OPCSystems_Tag() As System.String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As System.String)
            ' A different path resets the shown colour and the level-3 flag. Assigning the same
            ' path again does neither.
            If Value <> m_ForeColorV03TagPath Then
                If IsDesignerHosted() = False Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Level 3 counts as bad until its first update.
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        ' Compared with DarkGreen, the level-3 initializer.
        Return Not m_ForeColorV03True.Equals(System.Drawing.Color.DarkGreen)
    End Function

    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " ForeColor Properties v04 "

    ''' <summary>
    ''' The fourth-priority ForeColor path, consulted only past three levels that are unbound, or
    ''' good and False.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property ForeColorV04OPCSystems_Tag() As System.String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As System.String)
            If Value <> m_ForeColorV04TagPath Then
                If IsDesignerHosted() = False Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Level 4 counts as bad until its first update.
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

    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " ForeColor Properties v05 "

    ''' <summary>
    ''' The lowest-priority ForeColor path, scanned last.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property ForeColorV05OPCSystems_Tag() As System.String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As System.String)
            If Value <> m_ForeColorV05TagPath Then
                If IsDesignerHosted() = False Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Level 5 counts as bad until its first update.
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

    ''' <summary>
    ''' When level 5 is good and False as well, the ForeColorOPCSystemsFalse colour is used.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV05OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Location Properties "
    ''' <summary>
    ''' The X path. Empty leaves Left unbound and out of the registration list.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    ''' <summary>
    ''' The bad-quality position default of 0 puts the control at the parent's left edge while the X
    ''' tag is bad.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Gain 1 and offset 0 use the tag value directly as pixels.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    ''' <summary>
    ''' Defaults to 0, so Left equals Int(Gain * Value) until an offset is set.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0
    ''' <summary>
    ''' The Y path. Its four settings mirror the X fields above and are used in the same formula for
    ''' Top.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    ''' <summary>
    ''' The bad-quality Top, 0 by default, which is the parent's top edge.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1
    Private m_Location_Y_Offset As Integer = 0

#Region " Location.X Properties "
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Location.X Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' A different path moves the control to the fallback Left at once. Assigning the same
            ' path again does not move it.
            If Value <> m_Location_X_TagPath Then
                If IsDesignerHosted() = False Then
                    ' The fallback position is applied as soon as the path changes, before any
                    ' value arrives.
                    Me.Left = m_Location_X_BadQualityPosition
                End If
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The fallback is used for bad quality, for a Nothing or unsupported value, and when the
    ''' position calculation throws.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(0)> _
    Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Only the field changes. The control moves to this position the next time the X tag
            ' is bad or its path changes.
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Can be negative or fractional. Example: gain -0.5 with value 100 and offset 300 gives
    ''' Int(-50) + 300 = 250.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    <DefaultValue(1.0)> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' A gain of 0 pins Left to the offset for every value, because Int(0) is 0. A gain of
            ' -1 mirrors the value: 40 gives Left -40 with offset 0.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after Int, so it shifts the result by whole pixels and is never scaled.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    <DefaultValue(0)> _
    Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Changing the offset does not move the control until the next X update. For example,
            ' offset 15 with gain 1 and value 100 gives Left 115.
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Location.Y Properties "
    ''' <summary>
    ''' The Y path property, with the same Editor and DefaultValue pattern as the X path.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Location.Y Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            ' A different path moves the control to the fallback Top at once.
            If Value <> m_Location_Y_TagPath Then
                If IsDesignerHosted() = False Then
                    ' Same as X: the fallback Top is applied as soon as the path changes.
                    Me.Top = m_Location_Y_BadQualityPosition
                End If
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(0)> _
    Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Only the field changes. It is applied the next time the Y tag is bad or its path
            ' changes.
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    <DefaultValue(1.0)> _
    Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            ' For example, gain 2 with value 37.5 and offset 0 gives Int(75) = 75 for Top.
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    <DefaultValue(0)> _
    Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            ' For example, offset 40 with gain 1 and value 12 gives Top 52.
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#End Region

#Region " Size Properties "
    ''' <summary>
    ''' The Width path. Empty leaves Width unbound and out of the registration list.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' The bad-quality size defaults to 100 by 100 pixels.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    ''' <summary>
    ''' Gain 1 with offset 0 makes Width equal to the tag value in pixels, after Int removes any
    ''' fraction.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1
    Private m_Size_Width_Offset As Integer = 0
    ''' <summary>
    ''' The Height path. Its settings mirror the Width fields and use the same formula.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    ''' <summary>
    ''' The bad-quality height, 100 pixels, the same as the bad-quality width.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 100
    Private m_Size_Height_Gain As Double = 1
    Private m_Size_Height_Offset As Integer = 0

#Region " Width Properties "
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Size Width Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a different path resets Width to the fallback at once.
            If Value <> m_Size_Width_TagPath Then
                If IsDesignerHosted() = False Then
                    ' The fallback width applies as soon as the path changes, before any value
                    ' arrives.
                    Me.Width = m_Size_Width_BadQualityWidth
                End If
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(100)> _
    Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            ' Only the field changes. It is applied the next time the width tag is bad or its path
            ' changes.
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    <DefaultValue(1.0)> _
    Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            ' For example, gain 0.5 with value 301 gives Int(150.5) = 150 before the offset is
            ' added.
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    <DefaultValue(0)> _
    Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            ' With offset 10, a value of 0 gives Width 10 instead of 0.
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region "Height Properties"
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Size Height Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a different path resets Height to the fallback.
            If Value <> m_Size_Height_TagPath Then
                If IsDesignerHosted() = False Then
                    ' The fallback height applies as soon as the path changes, before any value
                    ' arrives.
                    Me.Height = m_Size_Height_BadQualityHeight
                End If
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(100)> _
    Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            ' Only the field changes. It is applied the next time the height tag is bad or its
            ' path changes.
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    <DefaultValue(1.0)> _
    Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            ' For example, gain 3 with value 2.9 gives Int(8.7) = 8 before the offset.
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    <DefaultValue(0)> _
    Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            ' For example, value 50 with gain 1 and offset -20 gives Height 30.
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#End Region

#Region " Tag Properties "
    ''' <summary>
    ''' The path for the control's Tag property. Empty leaves Tag unbound and out of the
    ''' registration list.
    ''' </summary>
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' Stored into Tag as a String on bad quality, on a formatting failure, and at once on a
    ''' run-time path change.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    ''' <summary>
    ''' The float format for Double and Single values written to Tag. It is separate from the Text
    ''' float format, so the two properties can show the same tag differently.
    ''' </summary>
    Private m_TagFormatFloat As String = "0.000"
    ''' <summary>
    ''' The integer format for every integral type written to Tag, independent of the Text integer
    ''' format.
    ''' </summary>
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' When True, Tag receives the timestamp text instead of the value, whatever the quality.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    ''' <summary>
    ''' The same default timestamp format as Text uses.
    ''' </summary>
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Tag Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a different path resets Tag to the bad-quality text. Assigning the same path
            ' again keeps the current Tag.
            If Value <> m_TagTagPath Then
                If IsDesignerHosted() = False Then
                    ' Tag receives the bad-quality text as a String until the new path reports.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    <DefaultValue("?????")> _
    Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Only the field changes. Tag is rewritten on the next update for its path.
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
    <DefaultValue("0.000")> _
    Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            ' A format that Double.ToString rejects, such as "D", throws during formatting and
            ' puts the bad-quality text into Tag instead.
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
    <DefaultValue("0")> _
    Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            ' For example, "#,##0" with 1234567 gives "1,234,567" in a culture that groups digits
            ' with commas.
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
    <DefaultValue("True")> _
    Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Stored into Tag as it is for a Boolean True, with no format call.
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
    <DefaultValue("False")> _
    Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Show Date and Time of value instead of value in Tag property")> _
    <DefaultValue(False)> _
    Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            ' Read on every update. The current Tag stays until the next value for the Tag path
            ' arrives.
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
    <DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
     Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Applied to the update's TimeStamp parameter. An invalid format leaves the previous
            ' Tag in place.
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Visible Properties "
    ''' <summary>
    ''' The Visible path. Empty leaves Visible unbound and out of the registration list.
    ''' </summary>
    Private m_VisibleTagPath As System.String = ""
    ''' <summary>
    ''' True keeps the control shown while the Visible tag is unknown or bad.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' True means a true value shows the control and a false value hides it. False reverses both
    ''' cases.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True

    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Visible Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor))> _
    Public Property VisibleOPCSystems_Tag() As System.String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As System.String)
            ' Only a different path applies the bad-quality visibility. Assigning the same path
            ' again leaves Visible alone.
            If Value <> m_VisibleTagPath Then
                If IsDesignerHosted() = False Then
                    ' Applied as soon as the path changes, so a bad-quality setting of False hides
                    ' the control before the first value arrives.
                    Me.Visible = m_VisibleBadQualityVisible
                End If
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
    <DefaultValue(True)> _
    Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            ' This is also the visibility the Catch applies when a Visible update throws.
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems")> _
    <Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show PictureBox when VisibleOPCSystems_Tag is False.")> _
    <DefaultValue(True)> _
    Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' The new mapping applies from the next good update. The current visibility is not
            ' recomputed here.
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Control Update Code "
    ''' <summary>
    ''' Runs once, from the constructor. The GUID is created only if none exists yet, so the key
    ''' stays the same for the life of the instance.
    ''' </summary>
    Private Sub Init()
        ' Must come before StartRuntime, which does nothing while the GUID is empty.
        If m_InstanceGUID = "" Then CreateNewGUID()
        ' If no path has been set yet, the list is empty and nothing is registered. Each later
        ' setter calls StartRuntime again with the complete list.
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Called from Init and from every property setter. Each call passes the whole current list of
    ''' bound paths, not just the one that changed.
    ''' </summary>
    Private Sub StartRuntime()
        ' In the designer nothing is registered, so a form being designed never receives live
        ' values.
        If IsDesignerHosted() = True Then
            ' Design-time instances return here on every call, so no setter ever registers them.
            Exit Sub
        End If
        ' Guards calls made before Init has created the GUID; Init calls StartRuntime again
        ' afterwards.
        If m_InstanceGUID = "" Then
            ' Skips registration until the instance key exists.
            Exit Sub
        End If
        Dim TagList As String()
        ' Rebuilt from the current fields on every call, so the list always reflects the latest
        ' paths, including ones set by earlier setters.
        TagList = ListOfTagPaths()
        ' With no bound paths, nothing is registered and m_InRuntime keeps its previous value.
        ' Clearing every path therefore does not unregister.
        If TagList.GetLength(0) > 0 Then
            ' ControlUpdateDelegate is the same delegate instance on every call, built once from
            ' UpdateValues.
            AddControlGUID(TagList, m_InstanceGUID, ControlUpdateDelegate)
            ' From here on, UpdateValues applies values, and Dispose calls RemoveControlGUID.
            m_InRuntime = True
        End If
    End Sub

    ''' <summary>
    ''' Its signature matches UpdateValues, so the values can be passed through Me.Invoke unchanged
    ''' as an Object array.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
    ''' <summary>
    ''' Held in a field so that each update reuses one delegate instead of creating a new one.
    ''' </summary>
    Private delegateCallback As SetValuesCallback = AddressOf SetFinalValues
    ''' <summary>
    ''' Passed to AddControlGUID on every registration.
    ''' </summary>
    Private ControlUpdateDelegate As ModuleOPCSystems.DelegateControlUpdateValues = AddressOf UpdateValues

    ''' <summary>
    ''' Together with m_InDesignMode, this caches the result of IsInDesignMode.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Declared with Dim at class level, which makes it a Private field. It is meaningful only once
    ''' m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Dim m_InDesignMode As Boolean = False

    ''' <summary>
    ''' All property setters and StartRuntime use this check. It is True while a designer hosts the
    ''' control, and then no bad-quality previews are written to the control properties.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        ' A thin wrapper, so every design-mode test in the class goes through the one cached
        ' check.
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' The result is cached after the first successful check. The first check happens during
    ''' construction (Init, then StartRuntime), so later calls return the value decided at that
    ''' time.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        ' The fast path after the first successful read. It returns the cached answer without
        ' asking LicenseManager again.
        If m_DesignModeHasBeenChecked = True Then
            Return m_InDesignMode
        Else
            ' LicenseManager.UsageMode is read inside a Try, so any failure counts as design mode.
            Try
                ' Unlike Component.DesignMode, which is only set once the control is sited,
                ' LicenseManager.UsageMode is already known inside the constructor.
                If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                    m_InDesignMode = True
                Else
                    m_InDesignMode = False
                End If
            Catch ex As Exception
                ' An exception is treated as design mode, so no registration happens. Nothing is
                ' cached, so the next call tries again.
                Return True
            End Try
            ' Set only after a successful read, so the Try above can run again after a failure.
            m_DesignModeHasBeenChecked = True
            ' Returns the result that has just been cached.
            Return m_InDesignMode
        End If
    End Function

    ''' <summary>
    ''' Builds the per-instance key from 16 random bytes. Within this class the string is only
    ''' passed to AddControlGUID and RemoveControlGUID, so only its uniqueness matters, not its GUID
    ''' version bits.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim MyGUID As Guid
        Dim GuidBytes(15) As Byte
        ' The Using block disposes the generator as soon as the bytes are filled.
        Using rng As RNGCryptoServiceProvider = New RNGCryptoServiceProvider()
            ' Fills all 16 bytes with cryptographic random data. Each instance draws its own
            ' bytes, so two controls on one form get different keys.
            rng.GetBytes(GuidBytes)
        End Using
        ' Guid(Byte()) requires exactly 16 bytes, which matches GuidBytes(15).
        MyGUID = New Guid(GuidBytes)
        ' ToString gives the 36-character hyphenated form used as the key.
        m_InstanceGUID = MyGUID.ToString
    End Sub

    ''' <summary>
    ''' Entry point handed to AddControlGUID. Before the first registration nothing is applied,
    ''' because m_InRuntime is still False.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' m_InRuntime becomes True only in StartRuntime and is never cleared in this class. Once
        ' registered, the control keeps applying updates even after all of its paths are emptied.
        If m_InRuntime = False Then
            ' Updates that arrive before registration are dropped without any effect on the
            ' control.
            Exit Sub
        End If
        ' Hands off to SetValues, which crosses to the UI thread before any property is touched.
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Marshals the update to the UI thread, because it may arrive on another thread and control
    ''' properties must be set on the thread that owns the handle.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' When the caller is already on the UI thread, Invoke runs SetFinalValues directly on that
        ' thread and still waits for it to finish.
        Try
            ' Invoke is synchronous, so the caller waits until SetFinalValues has finished on the
            ' UI thread. Exceptions thrown inside SetFinalValues also come back through Invoke
            ' into the Catch below.
            Me.Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            ' When the update cannot be applied (for example, the handle is not yet created, or
            ' the control is disposing), the path goes to AddRefreshTag instead of the value being
            ' dropped.
            AddRefreshTag(FullTagPath)
        End Try
    End Sub

    ''' <summary>
    ''' Used only inside SetFinalValues. The numbers have no meaning outside this class, and
    ''' DoubleFloat = 0 is the default value of myVarType.
    ''' </summary>
    Private Enum UpdateDataTypes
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
        ''' <summary>
        ''' Boolean values. They are written with the True and False texts, and count as 1 or 0 in
        ''' the position and size formulas.
        ''' </summary>
        LogicalDiscrete = 10
        ''' <summary>
        ''' String values. Text formats them with {0}, Tag stores them as received, the colour,
        ''' Enabled and Visible blocks test them for emptiness, and the position blocks parse them
        ''' when numeric.
        ''' </summary>
        TextString = 11
    End Enum

    ''' <summary>
    ''' Runs on the UI thread through Me.Invoke, so it sets control properties directly. The blocks
    ''' below are separate If statements, not ElseIf. One tag path bound to several properties (or
    ''' to several colour levels) updates all of them from the same call, in the order the blocks
    ''' appear.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)

        Dim myVarType As UpdateDataTypes
        Dim myLogicDisc As Boolean
        Dim myByteInt As Byte
        Dim myDoubleFloat As Double
        Dim myShortInt As Short
        Dim myIntNumber As Integer
        Dim myLongInt As Long
        Dim mySByteInt As SByte
        Dim mySingleFloat As Single
        ' Only a String value fills this local. In every other case it stays Nothing and is not
        ' read.
        Dim myStringText As String
        Dim myULongInt As ULong
        Dim myUIntNumber As UInteger
        Dim myUShortInt As UShort

        ' Only a good-quality value is unpacked. On bad quality, myVarType keeps its default
        ' (DoubleFloat, 0), but no Select below reads it, because each branch checks Quality
        ' first.
        If Quality Then
            ' Nothing with good quality is downgraded, so every property bound to this path shows
            ' its bad-quality setting.
            If Value Is Nothing Then
                ' The Text and Tag timestamp modes ignore quality, so they still write the
                ' update's timestamp after this.
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                ' The type tests use Is on GetType, which is an exact match. A boxed Decimal,
                ' DateTime or enum value matches none of the branches, falls to the Else, and is
                ' treated as bad quality.
                myVarType = UpdateDataTypes.DoubleFloat
                ' CDbl unboxes the Double unchanged. The conversions in the other branches
                ' likewise only unbox, since each type has already been checked.
                myDoubleFloat = CDbl(Value)
            ElseIf Value.GetType Is GetType(Integer) Then
                myVarType = UpdateDataTypes.IntegerNumber
                myIntNumber = CInt(Value)
            ElseIf Value.GetType Is GetType(Boolean) Then
                myVarType = UpdateDataTypes.LogicalDiscrete
                myLogicDisc = CBool(Value)
            ElseIf Value.GetType Is GetType(String) Then
                myVarType = UpdateDataTypes.TextString
                ' A String passes the type test even when empty. Emptiness is judged only later,
                ' block by block.
                myStringText = CStr(Value)
            ElseIf Value.GetType Is GetType(Long) Then
                myVarType = UpdateDataTypes.LongInteger
                myLongInt = CLng(Value)
            ElseIf Value.GetType Is GetType(ULong) Then
                myVarType = UpdateDataTypes.ULongInteger
                myULongInt = CULng(Value)
            ElseIf Value.GetType Is GetType(UInteger) Then
                myVarType = UpdateDataTypes.UIntegerNumber
                myUIntNumber = CUInt(Value)
            ElseIf Value.GetType Is GetType(Short) Then
                myVarType = UpdateDataTypes.ShortInteger
                myShortInt = CShort(Value)
            ElseIf Value.GetType Is GetType(UShort) Then
                myVarType = UpdateDataTypes.UShortInteger
                myUShortInt = CUShort(Value)
            ElseIf Value.GetType Is GetType(SByte) Then
                myVarType = UpdateDataTypes.SByteInteger
                mySByteInt = CSByte(Value)
            ElseIf Value.GetType Is GetType(Byte) Then
                myVarType = UpdateDataTypes.ByteInteger
                myByteInt = CByte(Value)
            ElseIf Value.GetType Is GetType(Single) Then
                myVarType = UpdateDataTypes.SingleFloat
                ' Kept as Single. The float formats and the position formulas handle it in their
                ' own branches, apart from Double.
                mySingleFloat = CSng(Value)
            Else
                ' Quality is a ByVal parameter, so clearing it here only affects the rest of this
                ' call.
                Quality = False
            End If
        End If

        'Text Properties V01
        If m_TextTagPath = FullTagPath Then
            ' The timestamp replaces the value whatever its quality, so bad quality does not show
            ' TextOPCSystemsBadQualityText in this mode.
            If m_TextShowTimeStamp = True Then
                ' An invalid format string throws FormatException. It is swallowed here and Text
                ' keeps its previous contents.
                Try
                    ' Formatted with the current culture, so month names and the separators that
                    ' the format asks for follow the user's settings.
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                ' Numbers are formatted with the current culture. For example, 3.14159 with
                ' "0.000" gives "3.142", with the culture's decimal separator.
                If Quality = True Then
                    ' The Try covers the whole Select, so a bad format string fails only the Text
                    ' property for this update. The other properties bound to the same path are
                    ' still updated.
                    Try
                        ' myVarType can be trusted here, because Quality is still True after the
                        ' unpacking above.
                        Select Case myVarType
                            Case UpdateDataTypes.DoubleFloat
                                ' For example, 1234.5 with "0.000" gives "1234.500", and with
                                ' "#,##0.0" it gives "1,234.5" in a culture that groups digits
                                ' with commas.
                                Me.Text = myDoubleFloat.ToString(m_TextFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                ' For example, 42 with "0" gives "42", and with "000" it gives
                                ' "042".
                                Me.Text = myIntNumber.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If myLogicDisc = True Then
                                    ' The Boolean texts are written as they are; no format call is
                                    ' involved.
                                    Me.Text = m_TextFormatBooleanTrue
                                Else
                                    Me.Text = m_TextFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' The value replaces {0}. Example: "Level: {0} m" with "3" gives
                                ' "Level: 3 m". A format containing {1} or an unbalanced brace
                                ' throws, and the Catch shows the bad-quality text.
                                Me.Text = String.Format(m_TextFormatString, myStringText)
                            Case UpdateDataTypes.LongInteger
                                ' The integer format applies to every integral width. "0.00" on 42
                                ' gives "42.00".
                                Me.Text = myLongInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                ' ULong is formatted directly, with no conversion to Double, so
                                ' even 18446744073709551615 keeps every digit with the format "0".
                                Me.Text = myULongInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Text = myUIntNumber.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Text = myShortInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Text = myUShortInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Text = mySByteInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Text = myByteInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Single values use the same float format as Double.
                                Me.Text = mySingleFloat.ToString(m_TextFormatFloat)
                        End Select
                    Catch ex As Exception
                        ' Any formatting failure is shown as bad quality rather than leaving the
                        ' old text.
                        Me.Text = m_TextBadQualityText
                    End Try
                Else
                    ' Reached on bad quality, on a Nothing value, and on an unsupported value
                    ' type.
                    Me.Text = m_TextBadQualityText
                End If
            End If
        End If

#Region " BackColor "
#Region " Color Update "
        ' ForeColorUpdate records whether any ForeColor path matched this update; it decides whether
        ' the render below runs.
        Dim ForeColorUpdate As Boolean = False
        'ForeColor V01
        If m_ForeColorTagPath = FullTagPath Then
            ' Set even when quality is bad, so that a level turning bad also repaints the control
            ' in the bad-quality colour.
            ForeColorUpdate = True
            ' Bad or unsupported quality skips the conversion and marks level 1 bad in the Else
            ' below.
            If Quality = True Then
                ' Quality is set before the Select, so the Catch below can set it back if
                ' conversion throws. A level's Value flag keeps its previous contents when quality
                ' goes bad; the render ignores Value while Quality is False.
                m_ForeColorTagV01Quality = True
                Try
                    ' Reduces the value to one truth flag. The number itself is not kept, so the
                    ' render works only from these flags.
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            ' Truth rule shared by the colour, Enabled and Visible blocks: any
                            ' non-zero number is True. A NaN float compares unequal to 0, so it
                            ' also counts as True.
                            If myDoubleFloat <> 0 Then
                                ' The magnitude is discarded: 0.001 and 1000 both set the flag
                                ' True, and only an exact 0 sets it False.
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            ' A Boolean is copied as it is.
                            If myLogicDisc = True Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' For strings, only the empty string is False. "0", "False" or " " all
                            ' count as True.
                            If myStringText <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' If a conversion throws, this level is treated as bad quality and not left
                    ' holding a stale value.
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                ' From now on, level 1 forces the bad-quality colour in the render below until a
                ' good update arrives for its path.
                m_ForeColorTagV01Quality = False
            End If
        End If

        'v02
        If m_ForeColorV02TagPath = FullTagPath Then
            ' Level 2 follows exactly the same steps as level 1, but into its own pair of flags.
            ForeColorUpdate = True
            If Quality = True Then
                ' Level 2 counts as good from here, unless the Select below throws.
                m_ForeColorTagV02Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV02Quality = False
                End Try
            Else
                ' Level 2 now forces the bad-quality colour whenever the render scan reaches it.
                m_ForeColorTagV02Quality = False
            End If
        End If

        'V03
        If m_ForeColorV03TagPath = FullTagPath Then
            ' Level 3 uses the same conversion rules as levels 1 and 2.
            ForeColorUpdate = True
            If Quality = True Then
                m_ForeColorTagV03Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV03Quality = False
                End Try
            Else
                ' Level 3 becomes bad. It decides the colour only if levels 1 and 2 are each
                ' unbound, or good and False.
                m_ForeColorTagV03Quality = False
            End If
        End If
        'v04
        If m_ForeColorV04TagPath = FullTagPath Then
            ' Level 4, with the same steps into its own flags.
            ForeColorUpdate = True
            If Quality = True Then
                m_ForeColorTagV04Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV04Quality = False
                End Try
            Else
                ' Level 4 becomes bad. It shows only if levels 1 to 3 are each unbound, or good
                ' and False.
                m_ForeColorTagV04Quality = False
            End If
        End If

        'v05
        If m_ForeColorV05TagPath = FullTagPath Then
            ' Level 5, the lowest priority, with the same steps.
            ForeColorUpdate = True
            If Quality = True Then
                m_ForeColorTagV05Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV05Quality = False
                End Try
            Else
                ' Level 5 becomes bad. It shows only if every higher level is unbound, or good and
                ' False.
                m_ForeColorTagV05Quality = False
            End If
        End If

#End Region
#Region " Color Render "
        ' The colour is recomputed only when this update touched one of the five ForeColor paths,
        ' and it is recomputed from the stored flags of all five levels, not just the one that
        ' changed.
        If ForeColorUpdate Then
            'Color Update Needed
            Dim ForeColorQualityBad As Boolean = False
            ' These five flags start False on each call. At most one of them ends up True, because
            ' the scan stops at the first True level.
            Dim ForeColorUseV01 As Boolean = False
            Dim ForeColorUseV02 As Boolean = False
            Dim ForeColorUseV03 As Boolean = False
            Dim ForeColorUseV04 As Boolean = False
            Dim ForeColorUseV05 As Boolean = False
            'ForeColor V01
            ForeColorQualityBad = False
            ' Levels with an empty path are skipped entirely and never force the bad-quality
            ' colour. The first level with bad quality stops the scan. Levels below the first True
            ' one are never examined, so bad quality there does not show. Example: V01 good and
            ' True with V02 bad gives ForeColorTrue, but V01 good and False with V02 bad gives the
            ' bad-quality colour.
            If m_ForeColorTagPath <> "" Then
                ' A bound level 1 decides first. An unbound level 1 falls straight through to
                ' level 2.
                If m_ForeColorTagV01Quality = True Then
                    If m_ForeColorTagV01Value = True Then
                        ' A True level 1 ends the scan; nothing below it is consulted.
                        ForeColorUseV01 = True
                    End If
                Else
                    ' A bad level 1 overrides everything: the bad-quality colour is chosen
                    ' whatever levels 2 to 5 hold.
                    ForeColorQualityBad = True
                End If
            End If
            'V02
            If ForeColorQualityBad = False And ForeColorUseV01 = False Then
                ' Reached only when V01 is unbound or good and False. A level whose path is set
                ' but that has had no update yet still has quality False from its field default or
                ' from its tag setter. Example: V01 and V02 bound, and V01 arrives good and False
                ' before V02's first value: the bad-quality colour is shown until V02 reports.
                If m_ForeColorV02TagPath <> "" Then
                    If m_ForeColorTagV02Quality = True Then
                        If m_ForeColorTagV02Value = True Then
                            ForeColorUseV02 = True
                        End If
                    Else
                        ForeColorQualityBad = True
                    End If
                End If
            End If
            'v03
            If ForeColorQualityBad = False And ForeColorUseV01 = False And ForeColorUseV02 = False Then
                ' Level 3 is examined only when the levels above produced neither a bad level nor
                ' a True level.
                If m_ForeColorV03TagPath <> "" Then
                    If m_ForeColorTagV03Quality = True Then
                        If m_ForeColorTagV03Value = True Then
                            ForeColorUseV03 = True
                        End If
                    Else
                        ForeColorQualityBad = True
                    End If
                End If
            End If
            'v04
            If ForeColorQualityBad = False And ForeColorUseV01 = False And ForeColorUseV02 = False And ForeColorUseV03 = False Then
                ' Level 4 is reached only past three levels that are each unbound, or good and
                ' False.
                If m_ForeColorV04TagPath <> "" Then
                    If m_ForeColorTagV04Quality = True Then
                        If m_ForeColorTagV04Value = True Then
                            ForeColorUseV04 = True
                        End If
                    Else
                        ForeColorQualityBad = True
                    End If
                End If
            End If
            'v05
            If ForeColorQualityBad = False And ForeColorUseV01 = False And ForeColorUseV02 = False And ForeColorUseV03 = False And ForeColorUseV04 = False Then
                ' Level 5, the last level scanned.
                If m_ForeColorV05TagPath <> "" Then
                    If m_ForeColorTagV05Quality = True Then
                        If m_ForeColorTagV05Value = True Then
                            ForeColorUseV05 = True
                        End If
                    Else
                        ForeColorQualityBad = True
                    End If
                End If
            End If

            ' Precedence is bad quality, then V01 through V05 in order, and finally the False
            ' colour when every level with a path is good and False.
            If ForeColorQualityBad Then
                ' For example, V01 unbound, V02 good and False and V03 bad gives this colour,
                ' because the scan stops at V03.
                Me.ForeColor = m_ForeColorBadQualityColor
            ElseIf ForeColorUseV01 Then
                ' Level 1 is good and True, so the level-1 True colour wins regardless of the
                ' lower levels.
                Me.ForeColor = m_ForeColorTrue
            ElseIf ForeColorUseV02 Then
                Me.ForeColor = m_ForeColorV02True
            ElseIf ForeColorUseV03 Then
                Me.ForeColor = m_ForeColorV03True
            ElseIf ForeColorUseV04 Then
                Me.ForeColor = m_ForeColorV04True
            ElseIf ForeColorUseV05 Then
                Me.ForeColor = m_ForeColorV05True
            Else
                ' For example, V01 and V02 bound and both good and False, with V03 to V05 unbound,
                ' gives ForeColorOPCSystemsFalse.
                Me.ForeColor = m_ForeColorFalse
            End If

        End If
#End Region

        ' Same role as ForeColorUpdate, for the BackColor levels.
        Dim BackgroundUpdate As Boolean = False
#Region " Color Variable Update "
        'V01
        If m_BackColorTagPath = FullTagPath Then
            ' Set even on bad quality, so that a level going bad repaints the background.
            BackgroundUpdate = True
            If Quality = True Then
                ' Mirrors the ForeColor blocks. Value stays unchanged while Quality is False and
                ' is only read when Quality is True.
                m_BackgroundTagV01Quality = True
                Try
                    ' Uses the same truth rules as the ForeColor levels: a non-zero number, a True
                    ' Boolean or a non-empty string sets the flag True.
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A throw during the conversion marks level 1 bad.
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                ' Level 1 now forces the bad-quality background whenever the render runs.
                m_BackgroundTagV01Quality = False
            End If
        End If

        'V02
        If m_BackColorV02TagPath = FullTagPath Then
            ' BackColor level 2, with the same steps as level 1 and its own flags.
            BackgroundUpdate = True
            If Quality = True Then
                m_BackgroundTagV02Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                ' Level 2 becomes bad. It shows only if level 1 is unbound, or good and False.
                m_BackgroundTagV02Quality = False
            End If
        End If

        'V03
        If m_BackColorV03TagPath = FullTagPath Then
            ' BackColor level 3, with the same steps.
            BackgroundUpdate = True
            If Quality = True Then
                m_BackgroundTagV03Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                ' Level 3 becomes bad. It shows only if levels 1 and 2 are each unbound, or good
                ' and False.
                m_BackgroundTagV03Quality = False
            End If
        End If

        'v04
        If m_BackColorV04TagPath = FullTagPath Then
            ' BackColor level 4, with the same steps.
            BackgroundUpdate = True
            If Quality = True Then
                m_BackgroundTagV04Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                ' Level 4 becomes bad. It shows only past three levels that are each unbound, or
                ' good and False.
                m_BackgroundTagV04Quality = False
            End If
        End If

        'v05
        If m_BackColorV05TagPath = FullTagPath Then
            ' BackColor level 5, the lowest priority, with the same steps.
            BackgroundUpdate = True
            If Quality = True Then
                m_BackgroundTagV05Quality = True
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If myStringText <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                ' Level 5 becomes bad. It shows only if every higher level is unbound, or good and
                ' False.
                m_BackgroundTagV05Quality = False
            End If
        End If
#End Region

#Region " Color Render "
        ' Same priority scan as ForeColor, over the BackColor level flags: the first level that is
        ' bad stops the scan, the first that is True wins, and if none is True the False colour is
        ' used.
        If BackgroundUpdate Then
            'Background Update Needed
            Dim BackgroundQualityBad As Boolean = False
            ' Reset on each call. At most one of these flags ends up True.
            Dim BackgroundUseV01 As Boolean = False
            Dim BackgroundUseV02 As Boolean = False
            Dim BackgroundUseV03 As Boolean = False
            Dim BackgroundUseV04 As Boolean = False
            Dim BackgroundUseV05 As Boolean = False

            'BackColor V01
            BackgroundQualityBad = False
            ' An unbound level 1 is skipped entirely, and any flags left from an earlier path are
            ' not read.
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality = True Then
                    If m_BackgroundTagV01Value = True Then
                        BackgroundUseV01 = True
                    End If
                Else
                    ' A bad level 1 forces the bad-quality background, whatever levels 2 to 5
                    ' hold.
                    BackgroundQualityBad = True
                End If
            End If
            'V02
            If BackgroundQualityBad = False And BackgroundUseV01 = False Then
                ' Level 2 is scanned only when level 1 did not decide.
                If m_BackColorV02TagPath <> "" Then
                    If m_BackgroundTagV02Quality = True Then
                        If m_BackgroundTagV02Value = True Then
                            BackgroundUseV02 = True
                        End If
                    Else
                        BackgroundQualityBad = True
                    End If
                End If
            End If
            'v03
            If BackgroundQualityBad = False And BackgroundUseV01 = False And BackgroundUseV02 = False Then
                ' Level 3 is scanned only when neither level 1 nor level 2 decided.
                If m_BackColorV03TagPath <> "" Then
                    If m_BackgroundTagV03Quality = True Then
                        If m_BackgroundTagV03Value = True Then
                            BackgroundUseV03 = True
                        End If
                    Else
                        BackgroundQualityBad = True
                    End If
                End If
            End If
            'v04
            If BackgroundQualityBad = False And BackgroundUseV01 = False And BackgroundUseV02 = False And BackgroundUseV03 = False Then
                ' Level 4 is scanned only past three undecided levels.
                If m_BackColorV04TagPath <> "" Then
                    If m_BackgroundTagV04Quality = True Then
                        If m_BackgroundTagV04Value = True Then
                            BackgroundUseV04 = True
                        End If
                    Else
                        BackgroundQualityBad = True
                    End If
                End If
            End If
            'v05
            If BackgroundQualityBad = False And BackgroundUseV01 = False And BackgroundUseV02 = False And BackgroundUseV03 = False And BackgroundUseV04 = False Then
                ' Level 5 is the last level scanned.
                If m_BackColorV05TagPath <> "" Then
                    If m_BackgroundTagV05Quality = True Then
                        If m_BackgroundTagV05Value = True Then
                            BackgroundUseV05 = True
                        End If
                    Else
                        BackgroundQualityBad = True
                    End If
                End If
            End If
            ' One bad-quality colour, BackColorOPCSystemsBadQualityColor, serves all five
            ' BackColor levels.
            If BackgroundQualityBad Then
                ' For example, V01 unbound, V02 good and False and V03 bad gives Yellow with the
                ' default colours.
                Me.BackColor = m_BackColorBadQualityColor
            ElseIf BackgroundUseV01 Then
                ' For example, V01 good and True gives Lime with the default colours, even if V02
                ' to V05 are bad.
                Me.BackColor = m_BackColorTrue
            ElseIf BackgroundUseV02 Then
                Me.BackColor = m_BackColorV02True
            ElseIf BackgroundUseV03 Then
                Me.BackColor = m_BackColorV03True
            ElseIf BackgroundUseV04 Then
                Me.BackColor = m_BackColorV04True
            ElseIf BackgroundUseV05 Then
                Me.BackColor = m_BackColorV05True
            Else
                ' Every bound level is good and False, so with the default colours the background
                ' turns Red.
                Me.BackColor = m_BackColorFalse
            End If
        End If
#End Region

#End Region

        'Enabled
        If m_EnabledTagPath = FullTagPath Then
            ' With EnabledOPCSystemsOnTrue False the mapping is inverted. A value of 0 enables the
            ' control and any non-zero value disables it.
            If Quality = True Then
                ' The Try makes any failure during the mapping fall back to the bad-quality
                ' Enabled state.
                Try
                    ' Uses the same truth rules as the colour levels, with the result passed
                    ' through OnTrue.
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0.0 Then
                                ' A non-zero Double applies OnTrue as it is.
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                ' Example: OnTrue True with value 0 gives Enabled False; OnTrue
                                ' False with value 0 gives Enabled True.
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' Strings are tested only for emptiness here. Unlike in the position
                            ' blocks, they are not parsed as numbers.
                            If myStringText <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' Unlike the good-quality branches, this fallback ignores OnTrue.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                ' The bad-quality setting is independent of OnTrue and is applied as is.
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If

#Region " Location "

        'Location.X
        If m_Location_X_TagPath = FullTagPath Then
            ' A True Quality means the value was unpacked into exactly one of the typed locals.
            If Quality Then
                ' Any exception in the calculation ends in the Catch, which moves the control to
                ' the fallback position.
                Try
                    ' TempDouble and TempInt are scoped to this Try block, so the Y, width and
                    ' height blocks each declare their own.
                    Dim TempDouble As Double
                    Dim TempInt As Integer
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            ' Position is Int(Value * Gain) + Offset. Int rounds toward negative
                            ' infinity, not toward zero. Example: 12.7 * 2 = 25.4, Int gives 25,
                            ' and with offset 10 Left becomes 35. For -1.3 with gain 1, Int gives
                            ' -2.
                            TempInt = Int(myDoubleFloat * m_Location_X_Gain) + m_Location_X_Offset
                            ' Left is assigned even when it already equals the result.
                            Me.Left = TempInt
                        Case UpdateDataTypes.IntegerNumber
                            ' Integral types are widened to Double before the gain is applied.
                            ' ULong values above 2^53 lose their low digits in this step.
                            TempDouble = myIntNumber
                            ' For example, 150 with gain 0.5 and offset 0 gives Int(75) = 75.
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.LogicalDiscrete
                            ' A Boolean counts as 1 or 0, so True with gain 50 and offset 10 gives
                            ' 60, and False gives 10.
                            If myLogicDisc = True Then
                                TempDouble = 1.0
                            Else
                                TempDouble = 0
                            End If
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.TextString
                            ' IsNumeric decides whether the string is read as a number or only
                            ' tested for emptiness.
                            If IsNumeric(myStringText) Then
                                TempDouble = System.Convert.ToDouble(myStringText)
                            Else
                                ' Example: "Open" with gain 50 and offset 10 gives 60, while ""
                                ' gives 10.
                                If myStringText <> "" Then
                                    TempDouble = 1
                                Else
                                    TempDouble = 0
                                End If
                            End If
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.LongInteger
                            TempDouble = myLongInt
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.ULongInteger
                            ' ULong is widened to Double before scaling.
                            TempDouble = myULongInt
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.UIntegerNumber
                            TempDouble = myUIntNumber
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.ShortInteger
                            TempDouble = myShortInt
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.UShortInteger
                            TempDouble = myUShortInt
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.SByteInteger
                            TempDouble = mySByteInt
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.ByteInteger
                            TempDouble = myByteInt
                            TempInt = Int(TempDouble * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                        Case UpdateDataTypes.SingleFloat
                            ' Single times Double is computed in Double, so the Single value keeps
                            ' its own precision here.
                            TempInt = Int(mySingleFloat * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = TempInt
                    End Select
                Catch ex As Exception
                    ' A result outside the Integer range makes the assignment to TempInt throw, so
                    ' a value such as 1E12 with gain 1 lands here and moves the control to the
                    ' fallback position.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                ' Bad or unsupported quality moves the control to the configured fallback
                ' position. It does not leave it where it was.
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If

        'Location.Y
        If m_Location_Y_TagPath = FullTagPath Then
            ' Same formula and fallbacks as Location.X, applied to Top.
            If Quality Then
                ' Same structure as the X block, with its own gain, offset and fallback.
                Try
                    Dim TempDouble As Double
                    Dim TempInt As Integer
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 20.9 with gain 1 and offset 5 gives Int(20.9) + 5 = 25.
                            TempInt = Int(myDoubleFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.IntegerNumber
                            TempDouble = myIntNumber
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                TempDouble = 1.0
                            Else
                                TempDouble = 0
                            End If
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.TextString
                            ' A numeric string is parsed. Otherwise a non-empty string counts as 1
                            ' and an empty one as 0, as in the X block.
                            If IsNumeric(myStringText) Then
                                TempDouble = System.Convert.ToDouble(myStringText)
                            Else
                                If myStringText <> "" Then
                                    TempDouble = 1
                                Else
                                    TempDouble = 0
                                End If
                            End If
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.LongInteger
                            TempDouble = myLongInt
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.ULongInteger
                            TempDouble = myULongInt
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.UIntegerNumber
                            TempDouble = myUIntNumber
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.ShortInteger
                            TempDouble = myShortInt
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.UShortInteger
                            TempDouble = myUShortInt
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.SByteInteger
                            TempDouble = mySByteInt
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.ByteInteger
                            TempDouble = myByteInt
                            TempInt = Int(TempDouble * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                        Case UpdateDataTypes.SingleFloat
                            TempInt = Int(mySingleFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = TempInt
                    End Select
                Catch ex As Exception
                    ' Any throw, such as an Integer overflow, sends Top to the fallback.
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                ' Bad quality moves the control to the fallback Top.
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If

#End Region

#Region " Size "
        'Size.Width
        If m_Size_Width_TagPath = FullTagPath Then
            ' Same formula and fallbacks as Location.X, applied to Width. Example: a level of 42.5
            ' with gain 4 and offset 20 gives Int(170) + 20 = 190.
            If Quality Then
                Try
                    Dim TempDouble As Double
                    Dim TempInt As Integer
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 63.99 with gain 1 gives Width 63, not 64, because Int
                            ' drops the fraction.
                            TempInt = Int(myDoubleFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.IntegerNumber
                            TempDouble = myIntNumber
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                ' True counts as 1, so with gain 120 and offset 20 the width
                                ' switches between 140 and 20.
                                TempDouble = 1.0
                            Else
                                TempDouble = 0
                            End If
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.TextString
                            If IsNumeric(myStringText) Then
                                TempDouble = System.Convert.ToDouble(myStringText)
                            Else
                                If myStringText <> "" Then
                                    TempDouble = 1
                                Else
                                    TempDouble = 0
                                End If
                            End If
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.LongInteger
                            TempDouble = myLongInt
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.ULongInteger
                            TempDouble = myULongInt
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.UIntegerNumber
                            TempDouble = myUIntNumber
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.ShortInteger
                            TempDouble = myShortInt
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.UShortInteger
                            TempDouble = myUShortInt
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.SByteInteger
                            TempDouble = mySByteInt
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.ByteInteger
                            TempDouble = myByteInt
                            TempInt = Int(TempDouble * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                        Case UpdateDataTypes.SingleFloat
                            TempInt = Int(mySingleFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = TempInt
                    End Select
                Catch ex As Exception
                    ' Any throw, such as an Integer overflow, sends Width to the fallback.
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                ' Bad quality resets Width to the fallback width.
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If

        'Size.Height
        If m_Size_Height_TagPath = FullTagPath Then
            ' Same formula and fallbacks as Location.X, applied to Height.
            If Quality Then
                Try
                    Dim TempDouble As Double
                    Dim TempInt As Integer
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 0.75 with gain 200 and offset 0 gives Height 150.
                            TempInt = Int(myDoubleFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.IntegerNumber
                            TempDouble = myIntNumber
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc = True Then
                                ' The same Boolean-as-1 rule applies: True with gain 40 and offset
                                ' 10 gives Height 50, and False gives 10.
                                TempDouble = 1.0
                            Else
                                TempDouble = 0
                            End If
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.TextString
                            If IsNumeric(myStringText) Then
                                TempDouble = System.Convert.ToDouble(myStringText)
                            Else
                                If myStringText <> "" Then
                                    TempDouble = 1
                                Else
                                    TempDouble = 0
                                End If
                            End If
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.LongInteger
                            TempDouble = myLongInt
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.ULongInteger
                            TempDouble = myULongInt
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.UIntegerNumber
                            TempDouble = myUIntNumber
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.ShortInteger
                            TempDouble = myShortInt
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.UShortInteger
                            TempDouble = myUShortInt
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.SByteInteger
                            TempDouble = mySByteInt
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.ByteInteger
                            TempDouble = myByteInt
                            TempInt = Int(TempDouble * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                        Case UpdateDataTypes.SingleFloat
                            TempInt = Int(mySingleFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = TempInt
                    End Select
                Catch ex As Exception
                    ' Any throw, such as an Integer overflow, sends Height to the fallback.
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                ' Bad quality resets Height to the fallback height.
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If

#End Region

        'Tag
        If m_TagTagPath = FullTagPath Then
            ' As with Text, the timestamp is written whatever the quality, and a bad format leaves
            ' the previous Tag.
            If m_TagShowTimeStamp = True Then
                Try
                    ' The timestamp goes into Tag as a String.
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                ' Only a good value is formatted. Otherwise the bad-quality text is stored.
                If Quality = True Then
                    Try
                        Select Case myVarType
                            Case UpdateDataTypes.DoubleFloat
                                ' Uses the Tag float format, independent of the Text float format.
                                Me.Tag = myDoubleFloat.ToString(m_TagFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                ' For example, 7 with "00" gives "07".
                                Me.Tag = myIntNumber.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If myLogicDisc = True Then
                                    ' Stored as it is.
                                    Me.Tag = m_TagFormatBooleanTrue
                                Else
                                    Me.Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' Unlike Text, the string is stored as received; there is no
                                ' string format for Tag.
                                Me.Tag = myStringText
                            Case UpdateDataTypes.LongInteger
                                Me.Tag = myLongInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Me.Tag = myULongInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Tag = myUIntNumber.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Tag = myShortInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Tag = myUShortInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Tag = mySByteInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Tag = myByteInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Single shares the Tag float format with Double.
                                Me.Tag = mySingleFloat.ToString(m_TagFormatFloat)
                        End Select
                    Catch ex As Exception
                        ' A format error stores the bad-quality text instead of leaving the old
                        ' Tag.
                        Me.Tag = m_TagBadQualityText
                    End Try
                Else
                    ' Tag is an Object, but it always receives a String from this method.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
        End If

        'Visible
        If m_VisibleTagPath = FullTagPath Then
            ' Same mapping as Enabled. A true value gives VisibleOPCSystemsOnTrue, a false value
            ' gives its opposite, and bad quality gives the fallback.
            If Quality = True Then
                ' Any failure during the mapping falls back to the bad-quality visibility.
                Try
                    Select Case myVarType
                        Case UpdateDataTypes.DoubleFloat
                            If myDoubleFloat <> 0.0 Then
                                ' Setting Visible here also hides or shows the control at run time
                                ' in the parent's layout.
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If myIntNumber <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If myLogicDisc Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' As with Enabled, strings are tested only for emptiness, not parsed.
                            If myStringText <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If myLongInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If myULongInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If myUIntNumber <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If myShortInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If myUShortInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If mySByteInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If myByteInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If mySingleFloat <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' This fallback ignores VisibleOPCSystemsOnTrue.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                ' Bad quality applies the fallback. With the default True, the control stays
                ' shown.
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Collects the non-empty paths of every bindable property for registration. A path bound to
    ''' several properties appears once for each, and the order follows the If statements below.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' Declared without a size; the ReDim below creates the empty array.
        Dim TempList() As String

        ' ReDim to -1 gives a zero-length array, not Nothing, so GetLength(0) below starts at 0.
        ReDim TempList(-1)

        ' Text comes first in the list.
        If m_TextTagPath <> "" Then
            ' Each entry grows the array by one. Example: with only Text and Visible bound, the
            ' result has length 2: the Text path, then the Visible path.
            ReDim Preserve TempList(TempList.GetLength(0))
            ' The new last index is the length minus one, so this writes into the slot just added.
            TempList(TempList.GetLength(0) - 1) = m_TextTagPath
        End If

        ' BackColor level 1 comes second. Levels 2 to 5 are appended only after Visible.
        If m_BackColorTagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_BackColorTagPath
        End If

        If m_EnabledTagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_EnabledTagPath
        End If

        If m_ForeColorTagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_ForeColorTagPath
        End If

        If m_Location_X_TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        If m_TagTagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_TagTagPath
        End If
        If m_VisibleTagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_VisibleTagPath
        End If
        ' BackColor levels 2 to 5 follow the ten single-level properties.
        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        ' ForeColor levels 2 to 5 come last. With every path set, the array reaches 18 entries.
        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If

        ' The last possible entry.
        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve TempList(TempList.GetLength(0))
            TempList(TempList.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If

        ' Never Nothing; it is empty when no property is bound.
        Return TempList
    End Function

#Region " Background Tag Values and Quality "
    ''' <summary>
    ''' Latest truth value and quality for each BackColor level. Quality starts False, so a bound
    ''' level counts as bad until its first update.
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
    ''' <summary>
    ''' Written only in SetFinalValues and by the BackColor v05 path setter, and read only by the
    ''' BackColor render scan.
    ''' </summary>
    Private m_BackgroundTagV05Quality As Boolean


#End Region

#Region " ForeColor Tag Values and Quality "
    ''' <summary>
    ''' Paths and True colours for ForeColor levels 2 to 5, read by the properties in the ForeColor
    ''' v02 to v05 regions.
    ''' </summary>
    Private m_ForeColorV02TagPath As System.String = ""
    ''' <summary>
    ''' DarkGreen, matching the level-1 True colour and the compare in
    ''' ShouldSerializeForeColorV02OPCSystemsTrue.
    ''' </summary>
    Private m_ForeColorV02True As Object = System.Drawing.Color.DarkGreen
    Private m_ForeColorV03TagPath As System.String = ""
    Private m_ForeColorV03True As Object = System.Drawing.Color.DarkGreen
    Private m_ForeColorV04TagPath As System.String = ""
    Private m_ForeColorV04True As Object = System.Drawing.Color.DarkGreen
    Private m_ForeColorV05TagPath As System.String = ""
    ''' <summary>
    ''' The level-5 True colour, compared with DarkGreen when deciding whether to serialize it.
    ''' </summary>
    Private m_ForeColorV05True As Object = System.Drawing.Color.DarkGreen

    ''' <summary>
    ''' Latest truth value and quality for each ForeColor level. Quality starts False, so a bound
    ''' level counts as bad until its first update.
    ''' </summary>
    Private m_ForeColorTagV01Value As Boolean
    ''' <summary>
    ''' Written by the ForeColor path setter and SetFinalValues, and read by the ForeColor render
    ''' scan.
    ''' </summary>
    Private m_ForeColorTagV01Quality As Boolean
    Private m_ForeColorTagV02Value As Boolean
    Private m_ForeColorTagV02Quality As Boolean
    Private m_ForeColorTagV03Value As Boolean
    Private m_ForeColorTagV03Quality As Boolean
    Private m_ForeColorTagV04Value As Boolean
    Private m_ForeColorTagV04Quality As Boolean
    Private m_ForeColorTagV05Value As Boolean
    ''' <summary>
    ''' The level-5 quality flag. The v05 path setter clears it, and each update for that path sets
    ''' it again.
    ''' </summary>
    Private m_ForeColorTagV05Quality As Boolean
#End Region

#End Region

End Class
