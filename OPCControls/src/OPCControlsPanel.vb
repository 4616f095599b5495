Imports System.ComponentModel
Imports System.Runtime.Remoting.Messaging

Imports OPCSystemsInterface
Imports OPCSystemsInterface.ModuleOPCSystems

<ToolboxBitmap(GetType(Panel))> _
Partial Public Class OPCControlsPanel
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' Holds the string form of a random GUID that Init creates once. It stays Nothing until then,
    ''' and StartRuntime will not register while it is empty, so no tag list is ever sent without a
    ''' key.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Classification of the incoming value's runtime type, used to choose the matching typed local
    ''' in SetFinalValues. DoubleFloat is the zero value, so it is also what an unclassified update
    ''' is left with.
    ''' </summary>
    Private Enum UpdateDataTypes
        ''' <summary>
        ''' The members are numbered 0 for DoubleFloat up to 11 for TextString, in this order. The
        ''' code compares them only by name, except that it relies on DoubleFloat being the zero
        ''' default of an unassigned local.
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
        ''' <summary>
        ''' Only a boxed Boolean falls into this class. A 0 or 1 that arrives as Int32 is classed as
        ''' IntegerNumber, so Text formats it as a number and not with the Boolean texts.
        ''' </summary>
        LogicalDiscrete
        ''' <summary>
        ''' Only this class goes through String.Format for Text. For Tag the string is stored as it
        ''' is.
        ''' </summary>
        TextString
    End Enum

    ''' <summary>
    ''' Init creates the GUID first, and property setters that run after construction rely on it to
    ''' register.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' If InitializeComponent sets a tag path, that setter finds no GUID yet and skips
        ' registration. Init's own StartRuntime then registers every path already set.
        Init()
    End Sub

    ''' <summary>
    ''' UpdateValues reads this flag. Until a registration succeeds, updates for this instance are
    ''' dropped before any thread switch takes place.
    ''' </summary>
    Private m_InRuntime As Boolean

    ''' <summary>
    ''' Reads always return True, and assignments are discarded.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), _
        Description("SyncConnection property always enabled.")> _
    Public Property SyncConnection() As Boolean
        Get
            'Determines if the OPC Systems Browser synchronizes with the control when 
            'a control is selected
            Return True
        End Get
        Set(ByVal Value As Boolean)
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' An empty value means Text is unbound. ListOfTagPaths leaves it out, and SetFinalValues
    ''' compares it with each update's FullTagPath by plain string equality, so a path only matches
    ''' when it is written exactly the same way.
    ''' </summary>
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' The Editor attribute makes the property grid open OPCControlsTagPathEditor for this value.
    ''' DefaultValue("") keeps an empty path out of the designer's generated code.
    ''' </summary>
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Text Property")> _
    Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' Changing the path at runtime shows the bad-quality text until the first value for
            ' the new path arrives. Assigning the same path keeps the current text, and in the
            ' designer the text is left untouched.
            If Value <> m_TextTagPath Then
                ' IsDesignerHosted caches its answer after the first successful read, so later
                ' path assignments cost only a field read here.
                If Not Me.IsDesignerHosted Then
                    ' This reads the bad-quality text stored at this moment. When an object
                    ' initializer sets both the path and TextOPCSystemsBadQualityText, list the
                    ' bad-quality text first, or the default "?????" is shown.
                    Me.Text = m_TextBadQualityText
                End If
            End If
            ' The path is stored whether or not it changed. Assigning Nothing leaves Text unbound,
            ' because Nothing compares equal to "" both here and in ListOfTagPaths.
            m_TextTagPath = Value
            ' Sends the whole list again. It now holds the new path, and it holds the old one only
            ' if another binding still names it.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shown for a bad-quality update, an unclassified value type, a number or string format that
    ''' throws, and a runtime path change. Timestamp mode does not use it.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' The DefaultValue attribute must stay equal to the field initializer, because the designer
    ''' writes the property into generated code only when the two differ.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("?????"), _
        Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> _
    Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            ' The Text already shown is not rewritten. The new text appears at the next
            ' bad-quality update or path change.
            m_TextBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Applies to Double and Single values, while every integer width uses
    ''' TextOPCSystemsFormatInteger. Example: 2.5 gives "2.5" with "0.0" and "2.500" with "0.000".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    <Category("OPC Systems"), DefaultValue("0.000"), _
        Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> _
    Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Like every format setter, this affects only later updates for the path. StartRuntime
            ' only sends the same list of paths again.
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used by all eight integer widths. Standard format strings work as well, for example 255 with
    ''' "X" gives "FF", and with "N0" gives "255".
    ''' </summary>
    Private m_TextFormatInteger As String = "0"
    <Category("OPC Systems"), DefaultValue("0"), _
        Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> _
    Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Written as it is when a Boolean value is True. It is not a format string, so braces or zeros
    ''' in it appear as typed.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    <Category("OPC Systems"), DefaultValue("True"), _
        Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> _
    Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Written as it is for a Boolean False. A numeric zero never uses it, because Booleans and
    ''' numbers take separate cases.
    ''' </summary>
    Private m_TextFormatBooleanFalse As String = "False"
    <Category("OPC Systems"), DefaultValue("False"), _
        Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> _
    Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Passed to String.Format with the string value as argument 0. A format without {0} shows only
    ''' its own text, and "{{" and "}}" show single braces.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    <Category("OPC Systems"), DefaultValue("{0}"), _
        Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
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
    ''' When True, Text shows the update's timestamp for every update on the path, bad quality
    ''' included, and the value format properties are not read.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    <Category("OPC Systems"), DefaultValue(False), _
        Description("Show Date and Time of value instead of value in Text property")> _
    Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' In a custom DateTime format, "/" and ":" are replaced by the current culture's date and time
    ''' separators, so the same format can print differently under other regional settings. Quoting
    ''' them, as in "MM'/'dd", prints the literal characters.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    <Category("OPC Systems"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
        Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
    Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Takes effect at the next update for the path. Text already shown keeps its old
            ' format.
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' This is level V01 of the BackColor priority walk in SetFinalValues. The V02 to V05 paths are
    ''' declared near the end of the class, each with its own True colour.
    ''' </summary>
    Private m_BackColorTagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property")> _
    Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Changing the path at runtime paints the bad-quality colour at once and marks V01
            ' bad. The walk then treats this level as bad until a value for the new path arrives,
            ' instead of reusing the old path's cached result. Assigning the same path changes
            ' nothing, and the designer is left alone.
            If Value <> m_BackColorTagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV01Quality = False
                End If
            End If

            ' As in the other path setters, the value is stored and the list sent again even when
            ' the path is unchanged.
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The field has no As clause, so it holds a boxed Color, and the property getter converts it
    ''' back to Drawing.Color.
    ''' </summary>
    Private m_BackColorTrue = Drawing.Color.Lime
    ''' <summary>
    ''' ShouldSerialize followed by the property name is the Windows Forms designer convention. The
    ''' colour is written to the form only when it differs from Lime, and this takes the place of a
    ''' DefaultValue attribute. The colour compared here must stay the same as the field initializer
    ''' above.
    ''' </summary>
    Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        ' Color.Equals compares the colour's name and known-colour state as well as its ARGB
        ' value. So Color.FromArgb(0, 255, 0) is still written to the form, even though it looks
        ' the same as Lime.
        Return Not m_BackColorTrue.Equals(Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag value is True")> _
    Public Property BackColorOPCSystemsTrue() As Drawing.Color
        Get
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Stored boxed. The panel is not repainted here, and the new colour appears at the
            ' next BackColor walk that settles on V01's True colour.
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Untyped like the True colour field, so it also holds a boxed Color. Red appears when every
    ''' configured level that the walk reaches is good and False.
    ''' </summary>
    Private m_BackColorFalse = Drawing.Color.Red
    Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        ' Uses the same Equals rule as the Lime check: only the named Red counts as the default,
        ' and this literal must match the initializer.
        Return Not m_BackColorFalse.Equals(Drawing.Color.Red)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag value is False")> _
    Public Property BackColorOPCSystemsFalse() As Drawing.Color
        Get
            Return m_BackColorFalse
        End Get
        Set(ByVal Value As Drawing.Color)
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Yellow is painted by the walk on bad quality, and also by every BackColor path setter at
    ''' runtime before any value for the new path arrives.
    ''' </summary>
    Private m_BackColorBadQualityColor = Drawing.Color.Yellow
    Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        ' Keep this literal in step with the Yellow initializer, so that the designer's choice to
        ' write the colour matches the real default.
        Return Not m_BackColorBadQualityColor.Equals(Drawing.Color.Yellow)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
    Public Property BackColorOPCSystemsBadQualityColor() As Drawing.Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As Drawing.Color)
            ' The panel is not repainted here. A panel already showing the old bad-quality colour
            ' keeps it until the next BackColor walk or path change.
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A single path with no priority levels. SetFinalValues reduces its value to True or False and
    ''' writes Enabled directly, with no cached state.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Enabled Property")> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' A new path at runtime applies the bad-quality Enabled state at once, before any
            ' value for it arrives.
            If Value <> m_EnabledTagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Uses the value stored in m_EnabledBadQualityEnabled at this moment, so set
                    ' EnabledOPCSystemsBadQualityEnabled before the path when both are assigned
                    ' together.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End If
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' True by default, so a bad or unreadable value leaves the panel enabled. Disabling a Panel
    ''' also disables the controls inside it.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    <Category("OPC Systems"), DefaultValue(True), Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Not applied at once. Enabled changes only at the next update for the path or the
            ' next path change.
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Chooses which result of the truth test enables the panel. True enables it on a non-zero,
    ''' non-empty or True value, and False enables it on 0, False or an empty string.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True
    <Category("OPC Systems"), DefaultValue(True), _
        Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable Panel when EnabledOPCSystems_Tag is False.")> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect at the next good update, and the current Enabled state is left alone.
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Level V01 of the ForeColor walk. ForeColor is resolved separately from BackColor, from its
    ''' own V02 to V05 paths.
    ''' </summary>
    Private m_ForeColorTagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property")> _
    Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Same as the BackColor path setter: the bad-quality colour shows at once and the V01
            ' cache is marked bad until the new path reports.
            If Value <> m_ForeColorTagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property
    Private m_ForeColorTrue = Drawing.Color.DarkGreen
    Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        ' Follows the BackColor pattern: only a colour equal to the named DarkGreen, name
        ' included, counts as the default and is left out of the form's code.
        Return Not m_ForeColorTrue.Equals(Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
    Public Property ForeColorOPCSystemsTrue() As Drawing.Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As Drawing.Color)
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' DarkRed appears when every configured ForeColor level reached in the walk is good and False.
    ''' </summary>
    Private m_ForeColorFalse = Drawing.Color.DarkRed
    Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        Return Not m_ForeColorFalse.Equals(Drawing.Color.DarkRed)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
    Public Property ForeColorOPCSystemsFalse() As Drawing.Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As Drawing.Color)
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Gray appears for bad quality in the walk, and at once when any ForeColor path changes at
    ''' runtime.
    ''' </summary>
    Private m_ForeColorBadQualityColor = Drawing.Color.Gray
    Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_ForeColorBadQualityColor.Equals(Drawing.Color.Gray)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
    Public Property ForeColorOPCSystemsBadQualityColor() As Drawing.Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Not repainted here. The next ForeColor walk or path change applies the new colour.
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Drives Left by Int(Gain * Value) + Offset. Every update for the path overwrites the
    ''' position, including any move made elsewhere in code.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Location.X Property")> _
    Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' A new path at runtime moves the panel to the bad-quality position at once, so it
            ' does not stay where the old tag put it.
            If Value <> m_Location_X_TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Left is measured within the parent's client area, so the default of 0 puts
                    ' the panel against the parent's left edge.
                    Me.Left = m_Location_X_BadQualityPosition
                End If
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Also used when scaling fails, for example when Gain * Value falls outside the Int32 range.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    <Category("OPC Systems"), DefaultValue(0), Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applied only at the next bad update or path change.
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The gain may be fractional or negative. Example: gain -1 with offset 500 places a value of
    ''' 100 at 400.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    ''' <summary>
    ''' DefaultValue(1.0) is a Double to match the property type. An Integer 1 would not equal the
    ''' Double 1.0, and the designer would then write the default into the form.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0), _
        Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' Takes effect at the next update, and the panel is not moved here.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Added after Int, so it shifts by whole pixels and is not scaled by the gain. Example: gain
    ''' 0.5, offset 10 and value 7 give Int(3.5) + 10 = 13.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0
    <Category("OPC Systems"), DefaultValue(0), _
        Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Same scaling rule as the X path, written to Top.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Location.Y Property")> _
    Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_Y_TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Top is measured within the parent's client area, so the default of 0 puts
                    ' the panel at the parent's top edge.
                    Me.Top = m_Location_Y_BadQualityPosition
                End If
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Used on bad quality and on scaling errors, like the X position.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0
    <Category("OPC Systems"), DefaultValue(0), Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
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
    ''' Fractional and negative gains work as they do for X. A negative gain moves the panel up as
    ''' the value grows, for example gain -2 with offset 300 puts a value of 50 at 200.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1
    <Category("OPC Systems"), DefaultValue(1.0), _
        Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' A whole-pixel offset added after Int.
    ''' </summary>
    Private m_Location_Y_Offset As Integer = 0
    <Category("OPC Systems"), DefaultValue(0), _
        Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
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
    ''' Drives Width by Int(Gain * Value) + Offset. Height has its own path and scaling below.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Size Width Property")> _
    Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            ' A new path at runtime applies the bad-quality width at once.
            If Value <> m_Size_Width_TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' The bad-quality width defaults to 100, not 0, so a panel whose width tag is
                    ' bad stays at a fixed, visible size.
                    Me.Width = m_Size_Width_BadQualityWidth
                End If
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' This width is used for bad quality and errors, and it is applied at once when the path
    ''' changes at runtime.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    ''' <summary>
    ''' DefaultValue(100) must match the field initializer.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(100), Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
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
    ''' Example: gain 0.5 with a value of 301 gives Int(150.5) = 150 before the offset is added.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1
    <Category("OPC Systems"), DefaultValue(1.0), _
        Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' A whole-pixel offset added after Int. Example: value 10, gain 1 and offset -4 give a width
    ''' of 6.
    ''' </summary>
    Private m_Size_Width_Offset As Integer = 0
    <Category("OPC Systems"), DefaultValue(0), _
        Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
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
    ''' Same scaling rule, written to Height.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Size Height Property")> _
    Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Height_TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Applies the stored bad-quality height, 100 unless changed, as soon as the
                    ' path changes at runtime.
                    Me.Height = m_Size_Height_BadQualityHeight
                End If
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Also used when a value cannot be scaled into an Int32.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 100
    <Category("OPC Systems"), DefaultValue(100), Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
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
    ''' Example: a Boolean True with gain 80 and offset 20 gives a height of 100, and False gives
    ''' 20.
    ''' </summary>
    Private m_Size_Height_Gain As Double = 1
    <Category("OPC Systems"), DefaultValue(1.0), _
        Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' A whole-pixel offset added after Int.
    ''' </summary>
    Private m_Size_Height_Offset As Integer = 0
    <Category("OPC Systems"), DefaultValue(0), _
        Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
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
    ''' The control's Tag receives text, not the raw value: numbers and Booleans are formatted, and
    ''' strings are stored as they are. Code that reads Tag therefore gets a String.
    ''' </summary>
    Private m_TagTagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Tag Property")> _
    Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            ' A new path at runtime puts the bad-quality text into Tag until the first value
            ' arrives.
            If Value <> m_TagTagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Replaces whatever object Tag held with the bad-quality string until a value
                    ' for the new path arrives.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "?????", like Text, but is held separately so that the two can differ.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    <Category("OPC Systems"), DefaultValue("?????"), _
        Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A float format for Tag, separate from TextOPCSystemsFormatFloat, so Tag can carry more or
    ''' fewer decimals than the displayed text.
    ''' </summary>
    Private m_TagFormatFloat As String = "0.000"
    <Category("OPC Systems"), DefaultValue("0.000"), _
        Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
    Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used for all eight integer widths written into Tag.
    ''' </summary>
    Private m_TagFormatInteger As String = "0"
    <Category("OPC Systems"), DefaultValue("0"), _
        Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
    Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Stored as it is in Tag when a Boolean value is True.
    ''' </summary>
    Private m_TagFormatBooleanTrue As String = "True"
    <Category("OPC Systems"), DefaultValue("True"), _
        Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
    Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Stored as it is in Tag when a Boolean value is False.
    ''' </summary>
    Private m_TagFormatBooleanFalse As String = "False"
    <Category("OPC Systems"), DefaultValue("False"), _
        Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
    Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, Tag receives the timestamp text for every update on the path, whatever its
    ''' quality.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    <Category("OPC Systems"), DefaultValue(False), _
        Description("Show Date and Time of value instead of value in Tag property")> _
    Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Uses the same culture-dependent separators as TextShowTimeStampFormat.
    ''' </summary>
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    <Category("OPC Systems"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
        Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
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
    ''' Drives Visible from the truth test of the value, inverted when VisibleOPCSystemsOnTrue is
    ''' False.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for Visible Property")> _
    Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            ' A new path at runtime applies the bad-quality Visible state at once. With the
            ' default of True, a panel hidden by the old tag reappears.
            If Value <> m_VisibleTagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Uses the value stored in m_VisibleBadQualityVisible at this moment. Setting
                    ' that property after the path does not show or hide the panel by itself.
                    Me.Visible = m_VisibleBadQualityVisible
                End If
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' True by default, so a bad or unreadable value leaves the panel shown.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    <Category("OPC Systems"), DefaultValue(True), Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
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
    ''' True shows the panel on a non-zero, non-empty or True value. False shows it on 0, False or
    ''' an empty string.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True
    <Category("OPC Systems"), DefaultValue(True), _
        Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show Panel when VisibleOPCSystems_Tag is False.")> _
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
    ''' Called once, from the constructor, after InitializeComponent.
    ''' </summary>
    Private Sub Init()
        ' Init only runs from the constructor, so the field is still Nothing here and a GUID is
        ' created once per instance.
        If m_InstanceGUID = "" Then CreateNewGUID()
        ' When every path is still empty, as it is straight after the field initializers, this
        ' call registers nothing. Registration then happens in the first setter that stores a
        ' path.
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Registers this instance's current list of tag paths under its GUID. It runs from the
    ''' constructor and from every property setter, so the list is sent again after each change.
    ''' Setters for formats and colours also call it, even though they leave the list unchanged. It
    ''' does nothing in the designer, before Init has created the GUID, or when no path is set. In
    ''' that last case any earlier registration and m_InRuntime are left as they were.
    ''' </summary>
    Private Sub StartRuntime()
        ' In the designer nothing is registered, so editing properties at design time sends no tag
        ' list.
        If Me.IsDesignerHosted Then Exit Sub
        ' An unset GUID field is Nothing, and Nothing compares equal to "" in VB, so this also
        ' covers the field before Init runs.
        If m_InstanceGUID = "" Then Exit Sub
        Dim ControlTagList() As String
        ' ListOfTagPaths builds a new array on each call, so each registration sends the paths
        ' exactly as they stand at that moment.
        ControlTagList = ListOfTagPaths()
        ' An empty list skips registration, and the flag below is not touched.
        If ControlTagList.GetLength(0) > 0 Then
            ' ControlUpdateDelegate is a single delegate created with the instance, so every
            ' registration passes the same callback into UpdateValues.
            ModuleOPCSystems.AddControlGUID(ControlTagList, m_InstanceGUID, ControlUpdateDelegate)
            ' Set only after AddControlGUID returns. If that call throws, the exception passes to
            ' the setter's caller and the flag keeps its old value.
            m_InRuntime = True
        End If
    End Sub

    ''' <summary>
    ''' Every design-mode check in the class goes through this wrapper, so they all share the cached
    ''' answer.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Meaningful only once m_DesignModeHasBeenChecked is True. Before that, its False says nothing
    ''' about the mode.
    ''' </summary>
    Private m_InDesignMode As Boolean = False

    ''' <summary>
    ''' LicenseManager.UsageMode is already correct inside the constructor, where the DesignMode
    ''' property is still False because no Site has been set yet. The answer is cached after the
    ''' first successful read. If the read throws, True is returned and nothing is cached, so the
    ''' next call tries again.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        If m_DesignModeHasBeenChecked = True Then
            Return m_InDesignMode
        End If
        Try
            ' UsageMode reports Designtime while code runs inside a design environment, and
            ' Runtime in a normal application.
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch ex As Exception
            Return True
        End Try
        ' The flag is set only after a successful read, so a cached False means runtime was
        ' actually confirmed.
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function

    ''' <summary>
    ''' Builds the instance key from 16 random bytes. The Guid constructor takes the bytes as they
    ''' are, so no version or variant bits are set. Only the string form is kept, and it keys both
    ''' registration and the removal in Dispose.
    ''' </summary>
    Private Sub CreateNewGUID()
        ' An upper bound of 15 gives 16 bytes, the length the Guid byte-array constructor
        ' requires.
        Dim bytGUID(15) As Byte
        Dim guidObject As System.Guid
        ' Using disposes the generator as soon as the bytes are filled.
        Using guidGenerator As New System.Security.Cryptography.RNGCryptoServiceProvider
            guidGenerator.GetBytes(bytGUID)
        End Using
        guidObject = New System.Guid(bytGUID)
        ' Guid.ToString gives the 36-character form: lower-case hex in groups separated by
        ' hyphens. That string is the key for every registration of this instance.
        m_InstanceGUID = guidObject.ToString
    End Sub

    ''' <summary>
    ''' Friend, so that ControlUpdateDelegate can expose it to ModuleOPCSystems. It may run on a
    ''' thread other than the UI thread, which is why SetValues marshals with Invoke.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        ' Updates are ignored until StartRuntime has registered at least one tag path. m_InRuntime
        ' is only ever set to True, in StartRuntime.
        If m_InRuntime = False Then Exit Sub
        ' Passes every argument on unchanged. The value is classified later, on the UI thread.
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Its signature matches SetFinalValues, so Invoke can pass the four arguments as an Object
    ''' array in this order.
    ''' </summary>
    Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
    ''' <summary>
    ''' Created once per instance by its field initializer and reused for every update.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' Field initializers run before the constructor body, so this delegate already exists when
    ''' Init's StartRuntime first passes it to AddControlGUID.
    ''' </summary>
    Private ControlUpdateDelegate As New ModuleOPCSystems.DelegateControlUpdateValues(AddressOf UpdateValues)

    ''' <summary>
    ''' Runs on the caller's thread and only marshals. Every property write happens in
    ''' SetFinalValues.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        ' Invoke rethrows on the calling thread any exception that SetFinalValues lets escape.
        ' Such an exception also lands in this catch and sends the path to AddRefreshTag.
        Try
            ' Invoke runs SetFinalValues synchronously on the thread that owns the window handle,
            ' so every property write happens on the UI thread while the calling thread waits.
            ' Invoke throws when the handle does not exist yet or the control has been disposed.
            ' That update is then not applied, and its tag path goes to AddRefreshTag instead.
            Me.Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
            'Try catch just incase the control is disposed while the data is updating.
        Catch ex As Exception
            ' Passes only the path. The value, quality and timestamp of the failed update are
            ' dropped.
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke. One update can drive several bindings: each block
    ''' below compares its own path with FullTagPath on its own. A tag bound to Text, BackColor and
    ''' Visible updates all three from the same value. An empty FullTagPath matches every binding
    ''' whose path is empty.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        Dim UpdateDataType As UpdateDataTypes
        ' One typed local per class. Only the one matching UpdateDataType is assigned, and the
        ' others stay at zero, False or Nothing.
        Dim UpdateDataDblFloat As Double
        Dim UpdateDataSglFloat As Single
        Dim UpdateDataSByte As SByte
        Dim UpdateDataByte As Byte
        Dim UpdateDataShrtInt As Short
        Dim UpdateDataUShrtInt As UInt16
        Dim UpdateDataIntgr As Int32
        Dim UpdateDataUIntgr As UInt32
        Dim UpdateDataLngInt As Int64
        Dim UpdateDataULngInt As UInt64
        Dim UpdateDataBoolean As Boolean
        ' Stays Nothing unless the value is a String. Only the TextString cases read it, and those
        ' run only after it has been set.
        Dim UpdateDataTextString As String
        Dim CurrentDataType As Type

        ' A value can be used only when its runtime type is exactly one of the twelve listed
        ' types. Nothing, and any other type, is downgraded to bad quality here, so every matching
        ' binding below shows its bad-quality fallback. In that case UpdateDataType keeps its
        ' default of DoubleFloat. That default is only read on the paths where Quality is still
        ' True.
        If Quality = True Then
            ' Nothing counts as bad quality even when the server marked the value good.
            If Value Is Nothing Then
                Quality = False
            Else
                ' GetType on a boxed value returns the value's own type, so a Double passed as
                ' Object reports Double.
                CurrentDataType = Value.GetType

                ' Matching is by exact type identity, so a boxed Enum, Decimal, DateTime, Char or
                ' array falls through to the Else below and is treated as bad quality.
                If CurrentDataType Is GetType(Double) Then
                    UpdateDataType = UpdateDataTypes.DoubleFloat
                    ' The exact type match means CDbl only unboxes, so it cannot fail or round
                    ' here.
                    UpdateDataDblFloat = CDbl(Value)
                ElseIf CurrentDataType Is GetType(Int32) Then
                    UpdateDataType = UpdateDataTypes.IntegerNumber
                    ' After the exact type match, this CType is a plain unboxing, and the same
                    ' holds for every branch below.
                    UpdateDataIntgr = CType(Value, Int32)
                ElseIf CurrentDataType Is GetType(Boolean) Then
                    UpdateDataType = UpdateDataTypes.LogicalDiscrete
                    UpdateDataBoolean = CType(Value, Boolean)
                ElseIf CurrentDataType Is GetType(String) Then
                    UpdateDataType = UpdateDataTypes.TextString
                    ' CStr of a String returns that same string.
                    UpdateDataTextString = CStr(Value)
                ElseIf CurrentDataType Is GetType(Int64) Then
                    UpdateDataType = UpdateDataTypes.LongInteger
                    ' Int64 values keep full precision for Text and the truth tests. Precision is
                    ' lost only where scaling converts them to Double.
                    UpdateDataLngInt = CType(Value, Int64)
                ElseIf CurrentDataType Is GetType(UInt64) Then
                    UpdateDataType = UpdateDataTypes.ULongInteger
                    ' UInt64 values above Int64's range are kept exactly for Text and the truth
                    ' tests.
                    UpdateDataULngInt = CType(Value, UInt64)
                ElseIf CurrentDataType Is GetType(UInt32) Then
                    UpdateDataType = UpdateDataTypes.UIntegerNumber
                    UpdateDataUIntgr = CType(Value, UInt32)
                ElseIf CurrentDataType Is GetType(Int16) Then
                    UpdateDataType = UpdateDataTypes.ShortInteger
                    UpdateDataShrtInt = CType(Value, Int16)
                ElseIf CurrentDataType Is GetType(UInt16) Then
                    UpdateDataType = UpdateDataTypes.UShortInteger
                    UpdateDataUShrtInt = CType(Value, UInt16)
                ElseIf CurrentDataType Is GetType(SByte) Then
                    UpdateDataType = UpdateDataTypes.SByteInteger
                    UpdateDataSByte = CType(Value, SByte)
                ElseIf CurrentDataType Is GetType(Byte) Then
                    UpdateDataType = UpdateDataTypes.ByteInteger
                    UpdateDataByte = CType(Value, Byte)
                ElseIf CurrentDataType Is GetType(Single) Then
                    UpdateDataType = UpdateDataTypes.SingleFloat
                    ' A Single is kept as Single, so Text formats the Single itself and not a
                    ' widened Double.
                    UpdateDataSglFloat = CType(Value, Single)
                Else
                    Quality = False
                End If
            End If
        End If

        'TextOPCSystems_Tag
        If m_TextTagPath = FullTagPath Then
            ' With TextShowTimeStamp on, the timestamp is shown whatever the quality or type of
            ' the value. A format string that ToString rejects leaves the previous text in place,
            ' because the catch is empty.
            If m_TextShowTimeStamp = True Then
                Try : Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception : End Try
            Else
                If Quality = True Then
                    Try
                        ' Every UpdateDataType member has a case here. A good-quality value
                        ' therefore writes Text either through its case or, if a format throws,
                        ' through the catch.
                        Select Case UpdateDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Custom numeric formats use the current culture's decimal
                                ' separator. Example: 3.14159 with "0.000" gives "3.142". The
                                ' integer format applies to every integer width here, from SByte
                                ' to ULong, and Single uses the float format.
                                Me.Text = UpdateDataDblFloat.ToString(m_TextFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                ' Example: 42 with the default integer format "0" gives "42", and
                                ' with "0000" gives "0042".
                                Me.Text = UpdateDataIntgr.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                ' A Boolean never goes through a format string; the True or False
                                ' text is written as it is.
                                If UpdateDataBoolean = True Then
                                    Me.Text = m_TextFormatBooleanTrue
                                Else
                                    Me.Text = m_TextFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' String.Format puts the value in place of {0}. Example: format
                                ' "Level: {0} m" with value "12" gives "Level: 12 m". A format
                                ' with unbalanced braces or an index above {0} throws, and the
                                ' catch shows the bad-quality text.
                                Me.Text = String.Format(m_TextFormatString, UpdateDataTextString)
                            Case UpdateDataTypes.LongInteger
                                Me.Text = UpdateDataLngInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                ' UInt64 values above Long.MaxValue still format correctly,
                                ' because ToString runs on the UInt64 itself.
                                Me.Text = UpdateDataULngInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Text = UpdateDataUIntgr.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Text = UpdateDataShrtInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Text = UpdateDataUShrtInt.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                ' SByte is signed: -5 with format "0" gives "-5".
                                Me.Text = UpdateDataSByte.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                ' Byte ranges from 0 to 255. With format "000", a value of 7 gives
                                ' "007".
                                Me.Text = UpdateDataByte.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Example: 2.5 as Single with "0.000" gives "2.500".
                                Me.Text = UpdateDataSglFloat.ToString(m_TextFormatFloat)
                        End Select
                    Catch ex As Exception
                        ' A format error shows the bad-quality text, the same as a bad-quality
                        ' update.
                        Me.Text = m_TextBadQualityText
                    End Try
                Else
                    ' Reached for a bad-quality update, a Nothing value, or a type outside the
                    ' twelve classes.
                    Me.Text = m_TextBadQualityText
                End If
            End If
        End If

        ' A local Boolean starts False on every call. It is set when this update matched any
        ' ForeColor path and gates the walk below.
        Dim bSomethingWasUpdated As Boolean


        'ForeColorOPCSystems_Tag
        If m_ForeColorTagPath = FullTagPath Then
            ' Set even when the update is bad, so the walk below still runs and can paint the
            ' bad-quality colour.
            bSomethingWasUpdated = True
            If Quality = True Then
                ' Marked good before the evaluation. The catch below sets it back to False if the
                ' evaluation throws.
                m_ForeColorTagV01Quality = True
                'Determine if ForeColor should be True or False based on Data Type and Value
                Try
                    ' For colours, a value counts as True when it is non-zero or a non-empty
                    ' string, and a Boolean is used as it is. NaN compares unequal to zero, so it
                    ' counts as True. A failure while evaluating marks this level bad instead of
                    ' keeping the previous value.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' -0.0 compares equal to 0, so a negative zero counts as False.
                            If UpdateDataDblFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            ' Example: 1, -1 and 42 all count as True, and only 0 counts as False.
                            If UpdateDataIntgr <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            ' A Boolean value is used as it is.
                            If UpdateDataBoolean = True Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' Any non-empty text counts as True, so the strings "0" and "False"
                            ' are both True here.
                            If UpdateDataTextString <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            ' For unsigned types, any value other than 0 counts as True.
                            If UpdateDataULngInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            ' A Single NaN also compares unequal to 0, so it counts as True as
                            ' well.
                            If UpdateDataSglFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' The value is not trusted after an error, so this level counts as bad in the
                    ' walk.
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                ' Only Quality changes. The cached Value keeps its last good result, and the walk
                ' ignores it while Quality is False.
                m_ForeColorTagV01Quality = False
            End If
        End If

        'ForeColorV02OPCSystems_Tag
        If m_ForeColorV02TagPath = FullTagPath Then
            ' A V02 to V05 path may equal the V01 path or another level's path. Each matching
            ' level then updates its own cache from the same value, and the walk decides which one
            ' shows.
            bSomethingWasUpdated = True
            If Quality = True Then
                ' Same pattern as V01, but writing only the V02 cache fields.
                m_ForeColorTagV02Quality = True
                'Determine if ForeColor should be True or False based on Data Type and Value
                Try
                    ' Same truthiness rule as the V01 block: non-zero, non-empty or True.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' An evaluation error marks only V02 bad and leaves the other levels' cached
                    ' state untouched.
                    m_ForeColorTagV02Quality = False
                End Try
            Else
                ' A bad update for V02 leaves its Value as it was. The walk reads that Value again
                ' only after a good update sets Quality back to True.
                m_ForeColorTagV02Quality = False
            End If
        End If

        'ForeColorV03OPCSystems_Tag
        If m_ForeColorV03TagPath = FullTagPath Then
            ' A match on V03 also triggers the walk, which then reads the cached state of all five
            ' levels.
            bSomethingWasUpdated = True
            If Quality = True Then
                ' The V03 cache fields follow the same rule as V01 and V02.
                m_ForeColorTagV03Quality = True
                'Determine if ForeColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' An error here affects only V03's Quality.
                    m_ForeColorTagV03Quality = False
                End Try
            Else
                ' Bad quality on V03 stops the walk at V03 whenever the walk reaches it.
                m_ForeColorTagV03Quality = False
            End If
        End If

        'ForeColorV04OPCSystems_Tag
        If m_ForeColorV04TagPath = FullTagPath Then
            ' A match on V04 triggers the walk in the same way.
            bSomethingWasUpdated = True
            If Quality = True Then
                m_ForeColorTagV04Quality = True
                'Determine if ForeColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' An error here affects only V04's Quality.
                    m_ForeColorTagV04Quality = False
                End Try
            Else
                ' Bad quality on V04 matters only when V01 to V03 are each empty or good and
                ' False.
                m_ForeColorTagV04Quality = False
            End If
        End If

        'ForeColorV05OPCSystems_Tag
        If m_ForeColorV05TagPath = FullTagPath Then
            ' V05 is the last ForeColor level. When all five paths are empty, only an update whose
            ' FullTagPath is empty reaches any of these blocks.
            bSomethingWasUpdated = True
            If Quality = True Then
                m_ForeColorTagV05Quality = True
                'Determine if ForeColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV05Quality = False
                End Try
            Else
                ' Bad quality on V05 is the last level that can force the bad-quality colour.
                m_ForeColorTagV05Quality = False
            End If
        End If

        'Find ForeColor Property setting based on priority
        If bSomethingWasUpdated = True Then
            ' Resolve ForeColor from the cached state of all five priority levels, not only the
            ' tag that changed, because each update carries one tag. The walk goes from V01 to
            ' V05. A configured level with bad quality stops the walk and forces the bad-quality
            ' colour. A good True stops it and picks that level's True colour. A good False or an
            ' empty path lets the next level decide. If every configured level is good and False,
            ' ForeColorOPCSystemsFalse applies. Example: V01 good False, V02 bad, V03 good True
            ' gives the bad-quality colour, because V02 stops the walk before V03 is read.
            ' Another: V01 empty, V02 good True gives ForeColorV02OPCSystemsTrue.
            Dim ForeColorBadQuality As Boolean = False
            ' Each flag records that the walk stopped at its level on a good True. At most one of
            ' them ends up True, and only while ForeColorBadQuality stays False.
            Dim bForeColor_V01_Final As Boolean = False
            Dim bForeColor_V02_Final As Boolean = False
            Dim bForeColor_V03_Final As Boolean = False
            Dim bForeColor_V04_Final As Boolean = False
            Dim bForeColor_V05_Final As Boolean = False
            ' V01 is the ForeColorOPCSystems_Tag path. An empty path skips this level entirely, so
            ' a V02 binding can act as the top priority on its own.
            If m_ForeColorTagPath <> "" Then
                If m_ForeColorTagV01Quality = False Then
                    ForeColorBadQuality = True
                Else
                    'Use This Value
                    If m_ForeColorTagV01Value = True Then bForeColor_V01_Final = True
                End If
            End If
            ' And evaluates both operands, which is harmless here because both are plain Boolean
            ' locals.
            If ForeColorBadQuality = False And bForeColor_V01_Final = False Then
                ' Comparison binds tighter than Not, so this reads Not (path = "") and tests that
                ' the V02 path is set.
                If Not m_ForeColorV02TagPath = "" Then
                    If m_ForeColorTagV02Quality = False Then
                        ForeColorBadQuality = True
                    Else
                        'Use This Value
                        If m_ForeColorTagV02Value = True Then bForeColor_V02_Final = True
                    End If
                End If
            End If
            ' Each later level is read only while no bad level and no True has been found above
            ' it.
            If ForeColorBadQuality = False And bForeColor_V01_Final = False And bForeColor_V02_Final = False Then
                If Not m_ForeColorV03TagPath = "" Then
                    If m_ForeColorTagV03Quality = False Then
                        ForeColorBadQuality = True
                    Else
                        'Use This Value
                        If m_ForeColorTagV03Value = True Then bForeColor_V03_Final = True
                    End If
                End If
            End If
            If ForeColorBadQuality = False And bForeColor_V01_Final = False And bForeColor_V02_Final = False And bForeColor_V03_Final = False Then
                If Not m_ForeColorV04TagPath = "" Then
                    If m_ForeColorTagV04Quality = False Then
                        ForeColorBadQuality = True
                    Else
                        'Use This Value
                        If m_ForeColorTagV04Value = True Then bForeColor_V04_Final = True
                    End If
                End If
            End If
            If ForeColorBadQuality = False And bForeColor_V01_Final = False And bForeColor_V02_Final = False And bForeColor_V03_Final = False And bForeColor_V04_Final = False Then
                If Not m_ForeColorV05TagPath = "" Then
                    If m_ForeColorTagV05Quality = False Then
                        ForeColorBadQuality = True
                    Else
                        'Use This Value
                        If m_ForeColorTagV05Value = True Then bForeColor_V05_Final = True
                    End If
                End If
            End If

            ' The order of this chain follows the walk: bad quality wins over every True, and
            ' V01's True colour is ForeColorOPCSystemsTrue. V02 to V05 have no False colour of
            ' their own. A panel whose levels are all good and False always shows
            ' ForeColorOPCSystemsFalse.
            If ForeColorBadQuality = True Then
                ' The boxed colour field is converted back to Color when it is assigned to
                ' ForeColor.
                Me.ForeColor = m_ForeColorBadQualityColor
            ElseIf bForeColor_V01_Final = True Then
                Me.ForeColor = m_ForeColorTrue
            ElseIf bForeColor_V02_Final = True Then
                Me.ForeColor = m_ForeColorV02True
            ElseIf bForeColor_V03_Final = True Then
                Me.ForeColor = m_ForeColorV03True
            ElseIf bForeColor_V04_Final = True Then
                Me.ForeColor = m_ForeColorV04True
            ElseIf bForeColor_V05_Final = True Then
                Me.ForeColor = m_ForeColorV05True
            Else
                ' Also reached when the update matched only empty ForeColor paths, which happens
                ' when FullTagPath is empty. With no level configured, the walk then paints the
                ' False colour.
                Me.ForeColor = m_ForeColorFalse
            End If

        End If

        ' Reset here so an update that only matched a ForeColor path does not also run the
        ' BackColor walk below. Each colour is re-resolved only when one of its own five paths
        ' matched.
        bSomethingWasUpdated = False

        'BackColorOPCSystems_Tag
        If m_BackColorTagPath = FullTagPath Then
            ' Same trigger rule as ForeColor: a match, good or bad, makes the BackColor walk run.
            bSomethingWasUpdated = True
            If Quality = True Then
                ' Marked good before the evaluation, and set back to False by the catch if the
                ' evaluation throws.
                m_BackgroundTagV01Quality = True
                'Determine if BackColor should be True or False based on Data Type and Value
                Try
                    ' Same truthiness rule as the ForeColor blocks. A failure marks this level bad
                    ' for the BackColor walk.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' An error marks BackColor V01 bad, and the walk then shows the bad-quality
                    ' colour.
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                ' A bad update changes only Quality and leaves the cached Value untouched.
                m_BackgroundTagV01Quality = False
            End If
        End If

        'BackColorV02OPCSystems_Tag
        If m_BackColorV02TagPath = FullTagPath Then
            ' Same pattern as BackColor V01, writing only the V02 cache fields.
            bSomethingWasUpdated = True
            If Quality = True Then
                m_BackgroundTagV02Quality = True
                'Determine if BackColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                ' Bad quality on V02 matters only when V01 is empty or good and False.
                m_BackgroundTagV02Quality = False
            End If
        End If

        'BackColorV03OPCSystems_Tag
        If m_BackColorV03TagPath = FullTagPath Then
            ' A match on V03 triggers the walk, which reads the cached state of all five levels.
            bSomethingWasUpdated = True
            If Quality = True Then
                m_BackgroundTagV03Quality = True
                'Determine if BackColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                ' Bad quality on V03 stops the walk there whenever the walk reaches it.
                m_BackgroundTagV03Quality = False
            End If
        End If

        'BackColorV04OPCSystems_Tag
        If m_BackColorV04TagPath = FullTagPath Then
            ' A match on V04 triggers the walk in the same way.
            bSomethingWasUpdated = True
            If Quality = True Then
                m_BackgroundTagV04Quality = True
                'Determine if BackColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                ' Bad quality on V04 matters only when V01 to V03 are each empty or good and
                ' False.
                m_BackgroundTagV04Quality = False
            End If
        End If

        'BackColorV05OPCSystems_Tag
        If m_BackColorV05TagPath = FullTagPath Then
            ' V05 is the last BackColor level.
            bSomethingWasUpdated = True
            If Quality = True Then
                m_BackgroundTagV05Quality = True
                'Determine if BackColor should be True or False based on Data Type and Value
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                ' Bad quality on V05 is the last level that can force the bad-quality colour.
                m_BackgroundTagV05Quality = False
            End If
        End If

        'Find BackColor Property setting based on priority
        If bSomethingWasUpdated = True Then
            ' BackColor uses the same priority walk over its cached V01 to V05 state. Bad quality
            ' on any configured level reached in the walk wins over every True below it. The first
            ' good True picks that level's colour, and all good False gives
            ' BackColorOPCSystemsFalse. Example: V01 good True and V02 bad gives
            ' BackColorOPCSystemsTrue, because the walk stops at V01 and never looks at V02.
            Dim BackColorBadQuality As Boolean = False
            ' At most one of these five flags ends up True, and only while BackColorBadQuality
            ' stays False.
            Dim bBackground_V01_Final As Boolean = False
            Dim bBackground_V02_Final As Boolean = False
            Dim bBackground_V03_Final As Boolean = False
            Dim bBackground_V04_Final As Boolean = False
            Dim bBackground_V05_Final As Boolean = False
            ' V01 is the BackColorOPCSystems_Tag path. An empty path skips the level, so the walk
            ' starts at the first configured one.
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality = False Then
                    BackColorBadQuality = True
                Else
                    'Use This Value
                    If m_BackgroundTagV01Value = True Then bBackground_V01_Final = True
                End If
            End If
            ' From here on, a level is read only if every level above it is empty or good and
            ' False.
            If BackColorBadQuality = False And bBackground_V01_Final = False Then
                If Not m_BackColorV02TagPath = "" Then
                    If m_BackgroundTagV02Quality = False Then
                        BackColorBadQuality = True
                    Else
                        'Use This Value
                        If m_BackgroundTagV02Value = True Then bBackground_V02_Final = True
                    End If
                End If
            End If
            If BackColorBadQuality = False And bBackground_V01_Final = False And bBackground_V02_Final = False Then
                If Not m_BackColorV03TagPath = "" Then
                    If m_BackgroundTagV03Quality = False Then
                        BackColorBadQuality = True
                    Else
                        'Use This Value
                        If m_BackgroundTagV03Value = True Then bBackground_V03_Final = True
                    End If
                End If
            End If
            If BackColorBadQuality = False And bBackground_V01_Final = False And bBackground_V02_Final = False And bBackground_V03_Final = False Then
                If Not m_BackColorV04TagPath = "" Then
                    If m_BackgroundTagV04Quality = False Then
                        BackColorBadQuality = True
                    Else
                        'Use This Value
                        If m_BackgroundTagV04Value = True Then bBackground_V04_Final = True
                    End If
                End If
            End If
            If BackColorBadQuality = False And bBackground_V01_Final = False And bBackground_V02_Final = False And bBackground_V03_Final = False And bBackground_V04_Final = False Then
                If Not m_BackColorV05TagPath = "" Then
                    If m_BackgroundTagV05Quality = False Then
                        BackColorBadQuality = True
                    Else
                        'Use This Value
                        If m_BackgroundTagV05Value = True Then bBackground_V05_Final = True
                    End If
                End If
            End If

            ' Bad quality is checked before any True colour. The V01 True colour is
            ' BackColorOPCSystemsTrue, and an all-False result uses BackColorOPCSystemsFalse.
            If BackColorBadQuality = True Then
                ' Yellow by default, the same colour the path setters paint at a runtime path
                ' change.
                Me.BackColor = m_BackColorBadQualityColor
            ElseIf bBackground_V01_Final = True Then
                Me.BackColor = m_BackColorTrue
            ElseIf bBackground_V02_Final = True Then
                Me.BackColor = m_BackColorV02True
            ElseIf bBackground_V03_Final = True Then
                Me.BackColor = m_BackColorV03True
            ElseIf bBackground_V04_Final = True Then
                Me.BackColor = m_BackColorV04True
            ElseIf bBackground_V05_Final = True Then
                Me.BackColor = m_BackColorV05True
            Else
                ' Red by default. With no BackColor path configured, an update with an empty
                ' FullTagPath also ends here.
                Me.BackColor = m_BackColorFalse
            End If
        End If

        'EnabledOPCSystems_Tag
        If m_EnabledTagPath = FullTagPath Then
            ' No cache and no priority here: the latest update alone decides Enabled.
            If Quality = True Then
                'Enable or Disable Control based on Data Type and Value
                Try
                    ' A truthy value sets Enabled to EnabledOPCSystemsOnTrue, and anything else
                    ' sets the inverse. Example: with OnTrue False, a value of 0 enables the panel
                    ' and a value of 5 disables it. Bad quality and errors use
                    ' EnabledOPCSystemsBadQualityEnabled whatever OnTrue is.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                ' Example: with OnTrue True, 3.5 enables the panel and 0.0
                                ' disables it.
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' The text "0" is non-empty, so it counts as True and sets Enabled to
                            ' OnTrue.
                            If UpdateDataTextString <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure while evaluating falls back to the same Enabled state as a
                    ' bad-quality update.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                ' Bad quality, including a Nothing value or an unclassified type, sets the
                ' configured bad-quality state.
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        'Location.X Position
        If m_Location_X_TagPath = FullTagPath Then
            ' No cache here: the latest good update alone decides Left.
            If Quality = True Then
                'Set Location.X Position based on Data Type and Value
                Dim dMathX As Double
                ' The rule is Left = Int(Gain * Value) + Offset for every numeric type. Double and
                ' Single multiply directly, and the other types pass through a Double first.
                Dim ScaledPixels As Int32
                ' A NaN or infinite product makes the conversion to Int32 throw, and the catch
                ' then moves the panel to the bad-quality position.
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Int floors toward negative infinity before the offset is added, and
                            ' the Double result becomes Int32 on assignment. Example: value 12.7,
                            ' gain 2, offset 5 gives Int(25.4) + 5 = 30. Value -2.5, gain 1,
                            ' offset 0 gives -3, not -2. A result outside the Int32 range throws
                            ' on that conversion, and the catch applies the bad-quality position.
                            ScaledPixels = Int(UpdateDataDblFloat * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.IntegerNumber
                            ' An Int32 widens to Double exactly, so the scaling matches a Double
                            ' value of the same size.
                            dMathX = UpdateDataIntgr
                            ' Int has already made the number whole, so the implicit conversion to
                            ' Int32 has nothing left to round.
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.LogicalDiscrete
                            ' Boolean maps to 1 or 0 before the gain. Example: gain 50 and offset
                            ' 10 put the panel at 60 when True and at 10 when False.
                            If UpdateDataBoolean = True Then
                                dMathX = 1
                            Else
                                dMathX = 0
                            End If
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.TextString
                            If IsNumeric(UpdateDataTextString) = True Then
                                dMathX = Convert.ToDouble(UpdateDataTextString)
                            Else
                                If UpdateDataTextString <> "" Then
                                    ' Non-numeric text counts as 1 and empty text as 0. Example:
                                    ' "abc" with gain 50 and offset 10 gives a Left of 60.
                                    dMathX = 1
                                Else
                                    dMathX = 0
                                End If
                            End If
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.LongInteger
                            ' A Long converts to Double before scaling, so very large values are
                            ' rounded before Int is applied.
                            dMathX = UpdateDataLngInt
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.ULongInteger
                            dMathX = UpdateDataULngInt
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.UIntegerNumber
                            dMathX = UpdateDataUIntgr
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.ShortInteger
                            dMathX = UpdateDataShrtInt
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.UShortInteger
                            dMathX = UpdateDataUShrtInt
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.SByteInteger
                            dMathX = UpdateDataSByte
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.ByteInteger
                            dMathX = UpdateDataByte
                            ScaledPixels = Int(dMathX * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                        Case UpdateDataTypes.SingleFloat
                            ' Multiplying by the Double gain widens the Single to Double, so
                            ' Single values follow the same floor rule as Double values.
                            ScaledPixels = Int(UpdateDataSglFloat * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = ScaledPixels
                    End Select
                Catch ex As Exception
                    ' Overflow, conversion and assignment errors all land here and use the
                    ' bad-quality X position.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                ' Bad quality moves the panel to the configured X position at once.
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If

        'Location.Y Position
        If m_Location_Y_TagPath = FullTagPath Then
            ' No cache here: the latest good update alone decides Top.
            If Quality = True Then
                'Set Location.Y Position based on Data Type and Value
                Dim dMathY As Double
                Dim ScaledPixels As Int32
                Try
                    ' Same rule as Location.X, applied to Top. Example: value 3, gain 10, offset
                    ' -5 gives 25.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ScaledPixels = Int(UpdateDataDblFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                            ' A NaN or out-of-range product throws on the conversion and the catch
                            ' applies the bad-quality Y.
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.IntegerNumber
                            dMathY = UpdateDataIntgr
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                dMathY = 1
                            Else
                                dMathY = 0
                            End If
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.TextString
                            ' Numeric text is scaled like a number, read with the current
                            ' culture's separators.
                            If IsNumeric(UpdateDataTextString) = True Then
                                dMathY = Convert.ToDouble(UpdateDataTextString)
                            Else
                                If UpdateDataTextString <> "" Then
                                    ' Non-numeric, non-empty text counts as 1. Example: with gain
                                    ' 30 and offset 0 it puts the top at 30.
                                    dMathY = 1
                                Else
                                    dMathY = 0
                                End If
                            End If
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.LongInteger
                            dMathY = UpdateDataLngInt
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.ULongInteger
                            dMathY = UpdateDataULngInt
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.UIntegerNumber
                            dMathY = UpdateDataUIntgr
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.ShortInteger
                            dMathY = UpdateDataShrtInt
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.UShortInteger
                            dMathY = UpdateDataUShrtInt
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.SByteInteger
                            dMathY = UpdateDataSByte
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.ByteInteger
                            dMathY = UpdateDataByte
                            ScaledPixels = Int(dMathY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                        Case UpdateDataTypes.SingleFloat
                            ScaledPixels = Int(UpdateDataSglFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = ScaledPixels
                    End Select
                Catch ex As Exception
                    ' Any conversion or assignment error uses the bad-quality Y position.
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                ' Bad quality moves the panel to the configured Y position at once.
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If

        'Size.Width Change
        If m_Size_Width_TagPath = FullTagPath Then
            ' No cache here: the latest good update alone decides Width.
            If Quality = True Then
                'Set Size.Width based on Data Type and Value
                Dim dMath_Width As Double
                Dim ScaledPixels As Int32
                Try
                    ' Same rule, applied to Width. Example: value 40, gain 2.5, offset 20 gives
                    ' Int(100) + 20 = 120. Bad quality and errors use
                    ' Size_Width_OPCSystemsBadQualityWidth, which defaults to 100.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ScaledPixels = Int(UpdateDataDblFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.IntegerNumber
                            dMath_Width = UpdateDataIntgr
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                dMath_Width = 1
                            Else
                                dMath_Width = 0
                            End If
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.TextString
                            If IsNumeric(UpdateDataTextString) = True Then
                                ' Numeric text scales like a number. Example: "40" with gain 2 and
                                ' offset 0 gives a width of 80.
                                dMath_Width = Convert.ToDouble(UpdateDataTextString)
                            Else
                                If UpdateDataTextString <> "" Then
                                    dMath_Width = 1
                                Else
                                    dMath_Width = 0
                                End If
                            End If
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.LongInteger
                            dMath_Width = UpdateDataLngInt
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.ULongInteger
                            dMath_Width = UpdateDataULngInt
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.UIntegerNumber
                            dMath_Width = UpdateDataUIntgr
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.ShortInteger
                            dMath_Width = UpdateDataShrtInt
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.UShortInteger
                            dMath_Width = UpdateDataUShrtInt
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.SByteInteger
                            dMath_Width = UpdateDataSByte
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.ByteInteger
                            dMath_Width = UpdateDataByte
                            ScaledPixels = Int(dMath_Width * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                        Case UpdateDataTypes.SingleFloat
                            ScaledPixels = Int(UpdateDataSglFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = ScaledPixels
                    End Select
                Catch ex As Exception
                    ' Any conversion or assignment error uses the bad-quality width.
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                ' Bad quality applies the configured width at once.
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If

        'Size.Height Change
        If m_Size_Height_TagPath = FullTagPath Then
            ' No cache here: the latest good update alone decides Height.
            If Quality = True Then
                'Set Size.Height based on Data Type and Value
                Dim dMath_Height As Double
                Dim ScaledPixels As Int32
                Try
                    ' Same rule, applied to Height. Example: value 7.9, gain 10, offset 0 gives
                    ' Int(79) = 79, and 7.99 gives Int(79.9) = 79.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ScaledPixels = Int(UpdateDataDblFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.IntegerNumber
                            dMath_Height = UpdateDataIntgr
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                dMath_Height = 1
                            Else
                                dMath_Height = 0
                            End If
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.TextString
                            If IsNumeric(UpdateDataTextString) = True Then
                                ' Numeric text scales like a number. Non-numeric text counts as 1
                                ' and empty text as 0.
                                dMath_Height = Convert.ToDouble(UpdateDataTextString)
                            Else
                                If UpdateDataTextString <> "" Then
                                    dMath_Height = 1
                                Else
                                    dMath_Height = 0
                                End If
                            End If
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.LongInteger
                            dMath_Height = UpdateDataLngInt
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.ULongInteger
                            dMath_Height = UpdateDataULngInt
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.UIntegerNumber
                            dMath_Height = UpdateDataUIntgr
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.ShortInteger
                            dMath_Height = UpdateDataShrtInt
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.UShortInteger
                            dMath_Height = UpdateDataUShrtInt
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.SByteInteger
                            dMath_Height = UpdateDataSByte
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.ByteInteger
                            dMath_Height = UpdateDataByte
                            ScaledPixels = Int(dMath_Height * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                        Case UpdateDataTypes.SingleFloat
                            ScaledPixels = Int(UpdateDataSglFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = ScaledPixels
                    End Select
                Catch ex As Exception
                    ' Any conversion or assignment error uses the bad-quality height.
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                ' Bad quality applies the configured height at once.
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If

        'TagOPCSystems_Tag
        If m_TagTagPath = FullTagPath Then
            ' Tag is handled after every other binding, so if this path also drives Text, Text is
            ' already written by the time Tag changes.
            If m_TagShowTimeStamp = True Then
                ' As with Text, the timestamp is written whatever the quality or type of the
                ' value. A rejected format leaves the previous Tag unchanged.
                Try : Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception : End Try
            Else
                If Quality = True Then
                    Try
                        Select Case UpdateDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Same rule as Text, but using TagOPCSystemsFormatFloat. Example:
                                ' 3.14159 with "0.0" stores "3.1".
                                Me.Tag = UpdateDataDblFloat.ToString(m_TagFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                Me.Tag = UpdateDataIntgr.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If UpdateDataBoolean = True Then
                                    Me.Tag = m_TagFormatBooleanTrue
                                Else
                                    Me.Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' Strings are stored as they are. Unlike Text, no format string
                                ' applies to them.
                                Me.Tag = UpdateDataTextString
                            Case UpdateDataTypes.LongInteger
                                Me.Tag = UpdateDataLngInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Me.Tag = UpdateDataULngInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Tag = UpdateDataUIntgr.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Tag = UpdateDataShrtInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Tag = UpdateDataUShrtInt.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Tag = UpdateDataSByte.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Tag = UpdateDataByte.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                Me.Tag = UpdateDataSglFloat.ToString(m_TagFormatFloat)
                        End Select
                    Catch ex As Exception
                        ' A numeric format that ToString rejects puts the bad-quality text into
                        ' Tag.
                        Me.Tag = m_TagBadQualityText
                    End Try
                Else
                    ' Bad quality, a Nothing value or an unclassified type stores the bad-quality
                    ' text in Tag.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
        End If

        'VisibleOPCSystems_Tag
        If m_VisibleTagPath = FullTagPath Then
            ' No cache here: the latest good update alone decides Visible.
            If Quality = True Then
                'Show or Hide Control based on Data Type and Value
                Try
                    ' A truthy value sets Visible to VisibleOPCSystemsOnTrue, and anything else
                    ' sets the inverse. Example: with OnTrue True, an empty string hides the
                    ' panel. Hiding does not touch the registration, so a later update can show
                    ' the panel again.
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If UpdateDataDblFloat <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If UpdateDataIntgr <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If UpdateDataBoolean = True Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If UpdateDataTextString <> "" Then
                                ' The text "0" is non-empty, so it counts as True. With OnTrue
                                ' True it shows the panel.
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If UpdateDataLngInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If UpdateDataULngInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UpdateDataUIntgr <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If UpdateDataShrtInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UpdateDataUShrtInt <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If UpdateDataSByte <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If UpdateDataByte <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If UpdateDataSglFloat <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' An error falls back to the bad-quality visibility setting.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                ' Bad quality sets the configured visibility, which is shown by default.
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If

    End Sub

    ''' <summary>
    ''' StartRuntime calls this on every setter. The array is rebuilt from the fields each time, so
    ''' it reflects the bindings as they stand at that call.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' Builds the list of bound paths in a fixed order: Text, BackColor, Enabled, ForeColor, X,
        ' Y, Width, Height, Tag, Visible, then BackColor V02 to V05, then ForeColor V02 to V05.
        ' Empty paths are left out. Duplicates are kept, so a path bound to two properties appears
        ' twice. When nothing is bound it returns a zero-length array, never Nothing.
        Dim TagPaths() As String
        ' ReDim to -1 creates a zero-length array, so GetLength(0) is 0 and the first ReDim
        ' Preserve below grows the array to one element.
        ReDim TagPaths(-1)

        ' Text is first in the list, so a path bound to Text is registered before any other
        ' binding.
        If m_TextTagPath <> "" Then
            ' Each add grows the array by one and writes into the new last slot. Example: with two
            ' paths stored, GetLength(0) is 2, ReDim makes indices 0 to 2, and the path goes to
            ' index 2.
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
        ' The V02 to V05 paths follow the single-level paths and are not placed beside their V01,
        ' so the list order does not follow priority.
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

        ' The caller receives a fresh array. Nothing here keeps a reference to it.
        Return TagPaths
    End Function

    ''' <summary>
    ''' Cached last result per colour priority level. Value holds the truthiness of the last good
    ''' update and Quality holds whether it was good. Both start False, so a configured level counts
    ''' as bad in the walk until its first good update arrives. Changing that level's path also
    ''' resets Quality to False.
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
    ''' The ForeColor cache fields mirror the BackColor ones above, and only the ForeColor walk
    ''' reads them.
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
    ''' Level V02 of the BackColor walk. It has a True colour but no False colour of its own.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority")> _
    Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Marks only the V02 level bad. The walk still reaches it only when V01 is empty or
            ' good and False.
            If Value <> m_BackColorV02TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' The whole BackColor is set to the bad-quality colour even though only V02
                    ' changed. The next BackColor walk then works it out again from all five
                    ' levels.
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV02Quality = False
                End If
            End If
            ' Stored and sent like the V01 path, even when it is unchanged.
            m_BackColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The V02 to V05 True colours default to the same Lime as V01, so which level fired cannot be
    ''' seen until they are set to different colours.
    ''' </summary>
    Private m_BackColorV02True = Drawing.Color.Lime
    Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return Not m_BackColorV02True.Equals(Drawing.Color.Lime)
    End Function
    ''' <summary>
    ''' Used only when V01 is empty or good and False, and V02 is good and True.
    ''' </summary>
    <Category("OPC Systems"), Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV02OPCSystemsTrue() As Drawing.Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Appears from the next BackColor walk that stops at V02.
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Level V03, read only when V01 and V02 are each empty or good and False.
    ''' </summary>
    Private m_BackColorV03TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority")> _
    Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV03TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Paints the bad-quality colour and marks V03 bad until the new path reports.
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Lime by default, like V01 and V02.
    ''' </summary>
    Private m_BackColorV03True = Drawing.Color.Lime
    Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        Return Not m_BackColorV03True.Equals(Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV03OPCSystemsTrue() As Drawing.Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As Drawing.Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Level V04, read only when V01 to V03 are each empty or good and False.
    ''' </summary>
    Private m_BackColorV04TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority")> _
    Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV04TagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Marks only V04 bad. The levels above it keep their cached state.
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property
    Private m_BackColorV04True = Drawing.Color.Lime
    Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        Return Not m_BackColorV04True.Equals(Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV04OPCSystemsTrue() As Drawing.Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As Drawing.Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Level V05, the last one walked. When it is good and False as well, BackColorOPCSystemsFalse
    ''' applies.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority")> _
    Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV05TagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Lime by default, like the other BackColor levels.
    ''' </summary>
    Private m_BackColorV05True = Drawing.Color.Lime
    Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        Return Not m_BackColorV05True.Equals(Drawing.Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV05OPCSystemsTrue() As Drawing.Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As Drawing.Color)
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor level V02. It follows the same rules as BackColor V02, applied to ForeColor.
    ''' </summary>
    Private m_ForeColorV02TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority")> _
    Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV02TagPath Then
                If Not Me.IsDesignerHosted Then
                    ' Paints the ForeColor bad-quality colour and marks only V02 bad.
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The V02 to V05 ForeColor True colours default to DarkGreen, the same as V01.
    ''' </summary>
    Private m_ForeColorV02True = Drawing.Color.DarkGreen
    Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV02True.Equals(Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV02OPCSystemsTrue() As Drawing.Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As Drawing.Color)
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor level V03, read only when V01 and V02 are each empty or good and False.
    ''' </summary>
    Private m_ForeColorV03TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority")> _
    Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV03TagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property
    Private m_ForeColorV03True = Drawing.Color.DarkGreen
    Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV03True.Equals(Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV03OPCSystemsTrue() As Drawing.Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As Drawing.Color)
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor level V04, read only when V01 to V03 are each empty or good and False.
    ''' </summary>
    Private m_ForeColorV04TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority")> _
    Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV04TagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV04Quality = False
                End If
            End If
            m_ForeColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property
    Private m_ForeColorV04True = Drawing.Color.DarkGreen
    Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV04True.Equals(Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV04OPCSystemsTrue() As Drawing.Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As Drawing.Color)
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor level V05, the last one walked. When it is good and False as well,
    ''' ForeColorOPCSystemsFalse applies.
    ''' </summary>
    Private m_ForeColorV05TagPath As String = ""
    <Category("OPC Systems"), Editor(GetType(OPCControlsTagPathEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(""), Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority")> _
    Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV05TagPath Then
                If Not Me.IsDesignerHosted Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV05Quality = False
                End If
            End If
            m_ForeColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' DarkGreen by default, like the other ForeColor levels.
    ''' </summary>
    Private m_ForeColorV05True = Drawing.Color.DarkGreen
    Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV05True.Equals(Drawing.Color.DarkGreen)
    End Function
    <Category("OPC Systems"), Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV05OPCSystemsTrue() As Drawing.Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Not repainted here. The colour appears at the next ForeColor walk that stops at V05.
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property


End Class
