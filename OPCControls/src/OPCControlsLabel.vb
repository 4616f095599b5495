' A Windows Forms Label whose Text, colors, Enabled, Visible, ImageIndex, position, size and Tag
' can each follow a tag path, falling back to configured values on bad quality. Every option
' setter calls StartRuntime, which passes the non-empty paths from ListOfTagPaths, a per-instance
' GUID and the UpdateValues delegate to ModuleOPCSystems.AddControlGUID. UpdateValues moves each
' update onto the control's thread with Invoke, and hands the path to
' ModuleOPCSystems.AddRefreshTag if Invoke throws. SetFinalValues classifies the value once and
' applies it to every property bound to that path. ForeColor and BackColor each weigh five
' prioritized paths, using quality and truth fields kept between updates.
Imports System.ComponentModel

''' <summary>
''' The toolbox shows the stock Label icon for this control, taken from the Label type itself, so
''' the control looks like an ordinary Label in the toolbox.
''' </summary>
<ToolboxBitmap(GetType(System.Windows.Forms.Label))> _
Public Class OPCControlsLabel
    Inherits System.Windows.Forms.Label

    ''' <summary>
    ''' The signature matches UpdateValues and SetFinalValues, so UpdateValues can pass a
    ''' four-element Object array to Invoke and have it bound by position to SetFinalValues' path,
    ''' value, quality and timestamp parameters. Changing the parameter list here means changing the
    ''' array built in UpdateValues as well.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)

#Region "Constructor"
    ''' <summary>
    ''' The order matters: base construction, then InitializeComponent, then Init. A property setter
    ''' that runs before Init finds no GUID and leaves StartRuntime at once, so the first real
    ''' attempt to start happens in Init, while the constructor is still running.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Init()

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The getter returns True whatever was assigned, because the setter discards its argument.
    ''' With DefaultValue(True) the value always matches the default, so the designer has nothing to
    ''' store for it.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("SyncConnection property always enabled.")> _
    <DefaultValue(True)> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Path for the Text binding; an empty string means Text is not driven. SetFinalValues compares
    ''' it with = against FullTagPath, so only updates that carry this same string reach the Text
    ''' branch.
    ''' </summary>
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Only a changed path at runtime resets the display; reassigning the same path still reruns
    ''' StartRuntime. The Editor attribute gives the property grid a custom editor type for picking
    ''' the path.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Text Property")> _
    <DefaultValue("")> _
    <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' This guard keeps a reassignment of the identical path from blanking out a value that
            ' is already on screen.
            If Value <> m_TextTagPath Then
                ' At design time the label keeps its designed Text; the reset happens only when
                ' the control runs outside a designer.
                If Not IsDesignerHosted() Then
                    ' The bad-quality text appears at once, so the label does not keep showing the
                    ' old path's value until the new path reports.
                    Text = m_TextBadQualityText
                End If
            End If

            ' The path is stored before StartRuntime so that ListOfTagPaths sees the new value.
            m_TextTagPath = Value

            ' This runs even when the path is unchanged or empty. When every path is empty,
            ' StartRuntime passes nothing on and m_InRuntime keeps its current value.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shown in Text when quality is bad, when the value is Nothing or of an unrecognized type, or
    ''' when formatting throws. It is also placed in Text as soon as the Text path changes at
    ''' runtime.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    <Category("OPC Systems")> _
    <Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> _
    <DefaultValue("?????")> _
    Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TextBadQualityText = Value

            ' Like every option setter, this only reruns StartRuntime and does not redraw the
            ' label; the new text appears the next time SetFinalValues reaches a bad-quality case
            ' for the Text path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Numeric format passed to ToString for Double values, for Single values, and for any integer
    ''' or Boolean value once gain or offset is non-default. Example: 3.14159 with "0.000" shows
    ''' "3.142".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    <Category("OPC Systems")> _
 <Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> _
 <DefaultValue("0.000")> _
 Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TextFormatFloat = Value

            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' Used only for Integer, Long, ULong, UInteger, Short, UShort, SByte and Byte values when gain
    ''' is 1 and offset is 0; otherwise the value is scaled as a Double and shown with the float
    ''' format instead. Example: Short 42 with "0" shows "42".
    ''' </summary>
    Private m_TextFormatInteger As String = "0"
    <Category("OPC Systems")> _
 <Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> _
 <DefaultValue("0")> _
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
    ''' Text shown for a True Boolean when gain and offset are at their defaults. With any other
    ''' gain or offset a Boolean becomes 1 or 0, is scaled, and uses the float format instead of
    ''' this string.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    <Category("OPC Systems")> _
    <Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> _
    <DefaultValue("True")> _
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
    ''' Text shown for a False Boolean, under the same gain and offset rule as the True text.
    ''' </summary>
    Private m_TextFormatBooleanFalse As String = "False"
    <Category("OPC Systems")> _
    <Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> _
    <DefaultValue("False")> _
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
    ''' Composite format for String values, passed to String.Format with the value as argument 0.
    ''' Example: "Mode: {0}" with "Auto" shows "Mode: Auto". A malformed format raises a
    ''' FormatException, which SetFinalValues catches and answers with the bad-quality text.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    <Category("OPC Systems")> _
  <Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
  <DefaultValue("{0}")> _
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
    ''' When True, Text shows the update's timestamp instead of its value, whatever the quality, so
    ''' a bad-quality update still shows its time rather than the bad-quality text.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean = False
    <Category("OPC Systems")> _
  <Description("Show Date and Time of value instead of value in Text property")> _
  <DefaultValue(False)> _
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
    ''' Custom DateTime format for the timestamp. If ToString rejects it, the exception is swallowed
    ''' and Text keeps its previous content.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    <Category("OPC Systems")> _
  <Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
  <DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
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
    ''' Multiplier for numeric Text values: shown value = Value * Gain + Offset. Example: Integer 5
    ''' with gain 2 and offset 1 becomes 11 and, with "0.000", shows "11.000". Any gain other than 1
    ''' makes integer and Boolean values use the float format.
    ''' </summary>
    Private m_TextGain As Double = 1
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to TextOPCSystems_Tag for final value.  Value = (Gain * Value) + Offset")> _
    <DefaultValue(1.0)> _
    Public Property TextOPCSystemsGain() As Double
        Get
            Return m_TextGain
        End Get
        Set(ByVal Value As Double)
            m_TextGain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after the gain. A non-zero offset alone also switches integer and Boolean values to
    ''' the float format. Example: Boolean True with gain 1 and offset 0.5 gives 1.5, shown "1.500".
    ''' Strings ignore both gain and offset.
    ''' </summary>
    Private m_TextOffset As Double = 0
    <Category("OPC Systems")> _
  <Description("Offset Added to TextOPCSystems_Tag for final value.  Value = (Gain * Value) + Offset")> _
  <DefaultValue(0.0)> _
  Public Property TextOPCSystemsOffset() As Double
        Get
            Return m_TextOffset
        End Get
        Set(ByVal Value As Double)
            m_TextOffset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Highest-priority BackColor path. Its state is resolved together with the V02 to V05 paths in
    ''' SetFinalValues; an empty path is skipped during that resolution rather than treated as bad.
    ''' </summary>
    Private m_BackColorTagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorTagPath Then
                If Not IsDesignerHosted() Then
                    ' BackColor goes to the bad-quality color at once and the slot's quality flag
                    ' is cleared, so this slot counts as bad in later resolutions until its new
                    ' path delivers a good value.
                    BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV01Quality = False
                End If
            End If

            m_BackColorTagPath = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Designer hook found by name for BackColorOPCSystemsTrue. The property has no DefaultValue
    ''' attribute, so this tells the serializer to store the color only when it differs from Lime.
    ''' Color.Equals also compares named-color identity, so an ARGB color with Lime's components
    ''' counts as different and is stored.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        If m_BackColorTrue.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Color used when slot 1 has good quality and a true value; it wins over every lower-priority
    ''' slot.
    ''' </summary>
    Private m_BackColorTrue = Color.Lime
    ''' <summary>
    ''' No DefaultValue attribute here; the ShouldSerialize method above decides whether the
    ''' designer stores the value.
    ''' </summary>
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorOPCSystems_Tag value is True")> _
  Public Property BackColorOPCSystemsTrue() As Color
        Get
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As Color)
            m_BackColorTrue = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The False color is stored only when it is not Red.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        If m_BackColorFalse.Equals(Color.Red) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Color used when every configured BackColor slot is good and none is true.
    ''' </summary>
    Private m_BackColorFalse = Color.Red
    <Category("OPC Systems")> _
  <Description("BackColor when BackColorOPCSystems_Tag value is False")> _
Public Property BackColorOPCSystemsFalse() As Color
        Get
            Return m_BackColorFalse
        End Get
        Set(ByVal Value As Color)
            m_BackColorFalse = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The bad-quality color is stored only when it is not Yellow.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        If m_BackColorBadQualityColor.Equals(Color.Yellow) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Shared by all five BackColor slots: applied when, walking slots 1 to 5, a configured slot
    ''' with bad quality is reached before any good slot with a true value. Each BackColor path
    ''' setter also paints it directly on a runtime path change.
    ''' </summary>
    Private m_BackColorBadQualityColor = Color.Yellow
    <Category("OPC Systems")> _
  <Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
  Public Property BackColorOPCSystemsBadQualityColor() As Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As Color)
            m_BackColorBadQualityColor = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Path driving Enabled. Unlike the color paths it has no stored quality flag, because each
    ''' update writes Enabled directly from this path's value.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Enabled Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_EnabledTagPath Then
                If Not IsDesignerHosted() Then
                    ' Enabled takes the bad-quality choice as soon as the path changes at runtime.
                    Enabled = m_EnabledBadQualityEnabled
                End If
            End If

            m_EnabledTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Enabled value used on bad quality, a Nothing or unrecognized value, or a failed conversion.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    <Category("OPC Systems")> _
  <Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
  <DefaultValue(True)> _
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
    ''' Polarity switch: a true value (non-zero number, non-empty string or True) sets Enabled to
    ''' this flag and a false value sets the inverse. Example: with False, a value of 0 enables the
    ''' label and 1 disables it.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True
    <Category("OPC Systems")> _
  <Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable Label when EnabledOPCSystems_Tag is False.")> _
  <DefaultValue(True)> _
  Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Highest-priority ForeColor path, resolved with the V02 to V05 paths in the same way as the
    ''' BackColor slots but with its own quality and truth fields.
    ''' </summary>
    Private m_ForeColorTagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorTagPath Then
                If Not IsDesignerHosted() Then
                    ' The bad-quality fore color shows at once and slot 1 is marked bad, so it
                    ' blocks lower slots until its new path reports good quality.
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV01Quality = False
                End If
            End If

            m_ForeColorTagPath = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The slot 1 true fore color is stored only when it is not DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        If m_ForeColorTrue.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' ForeColor when slot 1 is good and true; it overrides every lower slot.
    ''' </summary>
    Private m_ForeColorTrue = Color.DarkGreen
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
  Public Property ForeColorOPCSystemsTrue() As Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As Color)
            m_ForeColorTrue = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The False fore color is stored only when it is not DarkRed.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        If m_ForeColorFalse.Equals(Color.DarkRed) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' ForeColor when every configured ForeColor slot is good and none is true.
    ''' </summary>
    Private m_ForeColorFalse = Color.DarkRed
    <Category("OPC Systems")> _
  <Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
  Public Property ForeColorOPCSystemsFalse() As Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As Color)
            m_ForeColorFalse = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The bad-quality fore color is stored only when it is not Gray.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        If m_ForeColorBadQualityColor.Equals(Color.Gray) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Shared by all five ForeColor slots, applied when a configured slot with bad quality is
    ''' reached before any good true slot while walking slots 1 to 5.
    ''' </summary>
    Private m_ForeColorBadQualityColor = Color.Gray
    <Category("OPC Systems")> _
<Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
 Public Property ForeColorOPCSystemsBadQualityColor() As Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As Color)
            m_ForeColorBadQualityColor = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Second BackColor slot, consulted only when slot 1 is empty, or good and false.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    ' A runtime change paints the shared bad-quality color and marks slot 2 bad,
                    ' so until its new path reports good quality, slot 2 forces the bad color
                    ' whenever slot 1 does not decide first.
                    BackColor = m_BackColorBadQualityColor
                    m_BackgroundTagV02Quality = False
                End If
            End If

            m_BackColorV02TagPath = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The slot 2 true color is stored only when it is not Lime. All five BackColor true colors
    ''' share that default, so the slots look alike until each is given its own color.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        If m_BackColorV02True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Color for slot 2 good and true, used only when slot 1 did not decide.
    ''' </summary>
    Private m_BackColorV02True = Color.Lime
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
 Public Property BackColorV02OPCSystemsTrue() As Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV02True = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Third BackColor slot, reached only when slots 1 and 2 are each empty, or good and false.
    ''' </summary>
    Private m_BackColorV03TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV03TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor
                    ' A runtime change paints the bad-quality color and marks slot 3 bad until its
                    ' new path reports.
                    m_BackgroundTagV03Quality = False
                End If
            End If

            m_BackColorV03TagPath = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The slot 3 true color is stored only when it is not Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        If m_BackColorV03True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_BackColorV03True = Color.Lime
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
 Public Property BackColorV03OPCSystemsTrue() As Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV03True = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Fourth BackColor slot, reached only when slots 1 to 3 are each empty, or good and false.
    ''' </summary>
    Private m_BackColorV04TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV04TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor
                    ' A runtime change paints the bad-quality color and marks slot 4 bad until its
                    ' new path reports.
                    m_BackgroundTagV04Quality = False
                End If
            End If

            m_BackColorV04TagPath = Value

            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        If m_BackColorV04True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_BackColorV04True = Color.Lime
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
 Public Property BackColorV04OPCSystemsTrue() As Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV04True = Value

            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' Lowest-priority BackColor slot; if it too is empty, or good and false, the False color
    ''' applies.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_BackColorV05TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = m_BackColorBadQualityColor
                    ' A runtime change paints the bad-quality color and marks slot 5 bad until its
                    ' new path reports.
                    m_BackgroundTagV05Quality = False
                End If
            End If

            m_BackColorV05TagPath = Value

            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        If m_BackColorV05True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_BackColorV05True = Color.Lime
    <Category("OPC Systems")> _
    <Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
 Public Property BackColorV05OPCSystemsTrue() As Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV05True = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Second ForeColor slot, consulted only when slot 1 is empty, or good and false.
    ''' </summary>
    Private m_ForeColorV02TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    ' A runtime path change shows the bad-quality fore color and marks slot 2 bad.
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV02Quality = False
                End If
            End If

            m_ForeColorV02TagPath = Value

            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' The slot 2 fore color is stored only when it is not DarkGreen, the default shared by every
    ''' ForeColor true color.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        If m_ForeColorV02True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_ForeColorV02True = Color.DarkGreen
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV02OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV02True = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Third ForeColor slot, reached only when slots 1 and 2 are each empty, or good and false.
    ''' </summary>
    Private m_ForeColorV03TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV03TagPath Then
                If Not IsDesignerHosted() Then
                    ' A runtime path change shows the bad-quality fore color and marks slot 3 bad.
                    ForeColor = m_ForeColorBadQualityColor
                    m_ForeColorTagV03Quality = False
                End If
            End If

            m_ForeColorV03TagPath = Value

            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        If m_ForeColorV03True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_ForeColorV03True = Color.DarkGreen
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV03OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV03True = Value

            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' Fourth ForeColor slot, reached only when slots 1 to 3 do not decide the color.
    ''' </summary>
    Private m_ForeColorV04TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV04TagPath Then
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor
                    ' A runtime path change shows the bad-quality fore color and marks slot 4 bad.
                    m_ForeColorTagV04Quality = False
                End If
            End If

            m_ForeColorV04TagPath = Value

            StartRuntime()
        End Set
    End Property
    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        If m_ForeColorV04True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_ForeColorV04True = Color.DarkGreen
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
  Public Property ForeColorV04OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV04True = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lowest-priority ForeColor slot; when it does not decide either, the False fore color
    ''' applies.
    ''' </summary>
    Private m_ForeColorV05TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority")> _
    <DefaultValue("")> _
  <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV05TagPath Then
                If Not IsDesignerHosted() Then
                    ForeColor = m_ForeColorBadQualityColor
                    ' A runtime path change shows the bad-quality fore color and marks slot 5 bad.
                    m_ForeColorTagV05Quality = False
                End If
            End If

            m_ForeColorV05TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The slot 5 fore color is stored only when it is not DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        If m_ForeColorV05True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private m_ForeColorV05True = Color.DarkGreen
    <Category("OPC Systems")> _
    <Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
 Public Property ForeColorV05OPCSystemsTrue() As Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV05True = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Path driving ImageIndex through Int(Value * Gain) + Offset. Booleans count as 1 or 0, and
    ''' strings are parsed as numbers where possible.
    ''' </summary>
    Private m_ImageIndexTagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for ImageIndex Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property ImageIndexOPCSystems_Tag() As String
        Get
            Return m_ImageIndexTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ImageIndexTagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path sets ImageIndex to the bad-quality index at once.
                    ImageIndex = m_ImageIndexBadQualityIndex
                End If
            End If

            m_ImageIndexTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ImageIndex for bad quality and failed conversions. The default -1 is the Label value for no
    ''' image.
    ''' </summary>
    Private m_ImageIndexBadQualityIndex As Integer = -1
    <Category("OPC Systems")> _
    <Description("ImageIndex when ImageIndexOPCSystems_TagPath Quality is Bad")> _
    <DefaultValue(-1)> _
    Public Property ImageIndexOPCSystemsBadQualityIndex() As Integer
        Get
            Return m_ImageIndexBadQualityIndex
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndexBadQualityIndex = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Multiplied with the value before truncation. Example: 2.7 with gain 2 gives Int(5.4) = 5,
    ''' and then the offset is added.
    ''' </summary>
    Private m_ImageIndexGain As Double = 1
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to ImageIndexOPCSystems_TagPath for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset")> _
    <DefaultValue(1.0)> _
   Public Property ImageIndexOPCSystemsGain() As Double
        Get
            Return m_ImageIndexGain
        End Get
        Set(ByVal Value As Double)
            m_ImageIndexGain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Integer added after truncation. Example: Int(0.9 * 1) + 3 = 3. Because Int rounds toward
    ''' negative infinity, -0.5 with gain 1 gives -1 before the offset is added.
    ''' </summary>
    Private m_ImageIndexOffset As Integer = 0
    <Category("OPC Systems")> _
  <Description("Offset Added to ImageIndexOPCSystems_Tag for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset")> _
  <DefaultValue(0)> _
  Public Property ImageIndexOPCSystemsOffset() As Integer
        Get
            Return m_ImageIndexOffset
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndexOffset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Path driving Left through Int(Value * Gain) + Offset, with the same type rules as
    ''' ImageIndex.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Location.X Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_X_TagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path moves the label to the bad-quality X position at
                    ' once.
                    Left = m_Location_X_BadQualityPosition
                End If
            End If

            m_Location_X_TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Left used on bad quality or a failed conversion; the default 0 is the left edge of the
    ''' container.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    <Category("OPC Systems")> _
    <Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(0)> _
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
    ''' Scales the value into pixels before truncation. Example: 12.5 with gain 4 gives Int(50.0) =
    ''' 50.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
  <DefaultValue(1.0)> _
  Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Pixels added after truncation. Example: value 10, gain 2 and offset 30 put Left at 50.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0
    <Category("OPC Systems")> _
  <Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
  <DefaultValue(0)> _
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
    ''' Path driving Top through Int(Value * Gain) + Offset.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Location.Y Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_Y_TagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path moves the label to the bad-quality Y position at
                    ' once.
                    Top = m_Location_Y_BadQualityPosition
                End If
            End If

            m_Location_Y_TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Top used on bad quality or a failed conversion.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0
    <Category("OPC Systems")> _
    <Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(0)> _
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
    ''' Scales the value before truncation. Example: -3.2 with gain 1 gives Int(-3.2) = -4, not -3.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
  <DefaultValue(1.0)> _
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
    ''' Pixels added after truncation. Example: value 5, gain 10 and offset 100 put Top at 150.
    ''' </summary>
    Private m_Location_Y_Offset As Integer = 0
    <Category("OPC Systems")> _
  <Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
  <DefaultValue(0)> _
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
    ''' Path driving Width through Int(Value * Gain) + Offset.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Size Width Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Width_TagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path sets the bad-quality width at once.
                    Width = m_Size_Width_BadQualityWidth
                End If
            End If

            m_Size_Width_TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Width on bad quality or a failed conversion, 100 pixels by default.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    <Category("OPC Systems")> _
    <Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
  <DefaultValue(100)> _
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
    ''' Scales the value before truncation. Example: 75.6 with gain 2 gives Int(151.2) = 151.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
  <DefaultValue(1.0)> _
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
    ''' Added after truncation. Example: Byte 20, gain 5 and offset 10 give a Width of 110.
    ''' </summary>
    Private m_Size_Width_Offset As Integer = 0
    <Category("OPC Systems")> _
  <Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
  <DefaultValue(0)> _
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
    ''' Path driving Height through Int(Value * Gain) + Offset.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Size Height Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Height_TagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path sets the bad-quality height at once.
                    Height = m_Size_Height_BadQualityHeight
                End If
            End If

            m_Size_Height_TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Height on bad quality or a failed conversion, 16 pixels by default.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 16
    <Category("OPC Systems")> _
    <Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
    <DefaultValue(16)> _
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
    ''' Scales the value before truncation. Example: 4.5 with gain 10 gives Int(45.0) = 45.
    ''' </summary>
    Private m_Size_Height_Gain As Double = 1
    <Category("OPC Systems")> _
    <Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
  <DefaultValue(1.0)> _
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
    ''' Added after truncation. Example: value 0, gain 1 and offset 20 keep the Height at 20.
    ''' </summary>
    Private m_Size_Height_Offset As Integer = 0
    <Category("OPC Systems")> _
    <Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
  <DefaultValue(0)> _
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
    ''' Path driving the Tag property. Unlike Text, Tag takes no gain or offset, and a String value
    ''' is stored as is, without any format string.
    ''' </summary>
    Private m_TagTagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Tag Property")> _
    <DefaultValue("")> _
 <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_TagTagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path puts the bad-quality text into Tag at once.
                    Tag = m_TagBadQualityText
                End If
            End If

            m_TagTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Placed in Tag on bad quality, on a Nothing or unrecognized value, or when formatting throws.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    <Category("OPC Systems")> _
    <Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    <DefaultValue("?????")> _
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
    ''' Format for Double and Single values written to Tag. Example: 0.5 with "0.000" gives "0.500".
    ''' </summary>
    Private m_TagFormatFloat As String = "0.000"
    <Category("OPC Systems")> _
  <Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
  <DefaultValue("0.000")> _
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
    ''' Format for every integer type written to Tag. Example: Long 1200 with "0" gives "1200".
    ''' </summary>
    Private m_TagFormatInteger As String = "0"
    <Category("OPC Systems")> _
    <Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
  <DefaultValue("0")> _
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
    ''' String placed in Tag for a True Boolean.
    ''' </summary>
    Private m_TagFormatBooleanTrue As String = "True"
    <Category("OPC Systems")> _
    <Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
  <DefaultValue("True")> _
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
    ''' String placed in Tag for a False Boolean.
    ''' </summary>
    Private m_TagFormatBooleanFalse As String = "False"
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

    ''' <summary>
    ''' Like TextShowTimeStamp, this writes the timestamp whatever the quality of the update.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean = False
    <Category("OPC Systems")> _
    <Description("Show Date and Time of value instead of value in Tag property")> _
  <DefaultValue(False)> _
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
    ''' If ToString rejects this format, Tag keeps its previous content.
    ''' </summary>
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    <Category("OPC Systems")> _
 <Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
 <DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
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
    ''' Path driving Visible, with the same truthiness and polarity rules as Enabled.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    <Category("OPC Systems")> _
    <Description("OPC Systems Tag and Parameter for Visible Property")> _
    <DefaultValue("")> _
   <Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_VisibleTagPath Then
                If Not IsDesignerHosted() Then
                    ' At runtime a changed path applies the bad-quality visibility at once; with
                    ' VisibleOPCSystemsBadQualityVisible set to False, the label disappears until
                    ' good data arrives.
                    Visible = m_VisibleBadQualityVisible
                End If
            End If

            m_VisibleTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Visibility on bad quality, a Nothing or unrecognized value, or a failed conversion.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    <Category("OPC Systems")> _
  <Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
  <DefaultValue(True)> _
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
    ''' Polarity switch like EnabledOPCSystemsOnTrue. Example: with False, a value of 0 shows the
    ''' label and 1 hides it.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True
    <Category("OPC Systems")> _
  <Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show Label when VisibleOPCSystems_Tag is False.")> _
  <DefaultValue(True)> _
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
    ''' Per-instance key created once in Init and passed to AddControlGUID. While it is Nothing,
    ''' StartRuntime returns at once, because VB's string = treats Nothing as equal to an empty
    ''' string.
    ''' </summary>
    Private m_InstanceGUID As String

    ''' <summary>
    ''' Set True by StartRuntime after the first non-empty path list is passed on; UpdateValues
    ''' ignores every update until then. Nothing in this class sets it back to False.
    ''' </summary>
    Private m_InRuntime As Boolean

    ''' <summary>
    ''' Created once per instance, so each Invoke in UpdateValues reuses the same delegate to
    ''' SetFinalValues.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' Delegate to UpdateValues, handed to ModuleOPCSystems.AddControlGUID together with the GUID.
    ''' Its signature has to stay in line with ModuleOPCSystems.DelegateControlUpdateValues.
    ''' </summary>
    Private ControlUpdateDelegate As ModuleOPCSystems.DelegateControlUpdateValues = AddressOf Me.UpdateValues
#End Region

#Region "Init and Runtime Config"
    ''' <summary>
    ''' Called once from the constructor: create the GUID, then try to start. The GUID check keeps
    ''' an existing key from being replaced.
    ''' </summary>
    Private Sub Init()
        If m_InstanceGUID = "" Then
            'Create GUID
            CreateNewGUID()
        End If


        ' With the GUID now set, StartRuntime gets past its first check and evaluates design mode
        ' while the constructor is still running.
        StartRuntime()

    End Sub

    ''' <summary>
    ''' Shared by Init and every option setter. It rebuilds the full path list each time and passes
    ''' all of it, never just the path that changed.
    ''' </summary>
    Private Sub StartRuntime()
        ' A setter that runs before Init, while the GUID is still unset, stops here.
        If m_InstanceGUID = "" Then Exit Sub
        ' In a designer no data is requested and m_InRuntime stays False.
        If IsDesignerHosted() Then Exit Sub

        ' Rebuilt from the current fields on every call, so the list reflects the latest setter
        ' values.
        Dim TagPaths() As String = ListOfTagPaths()
        ' When every path is empty, nothing is passed on and m_InRuntime keeps its current value.
        If TagPaths.GetLength(0) > 0 Then
            ' Each call passes the same GUID and the same delegate instance, together with the
            ' current path list.
            ModuleOPCSystems.AddControlGUID(TagPaths, m_InstanceGUID, ControlUpdateDelegate)
            ' This opens the gate in UpdateValues.
            m_InRuntime = True
        Else
            'No Tag Paths, Don't start Control
        End If
    End Sub

    ''' <summary>
    ''' Thin wrapper; every design-mode check in this class goes through the cached IsInDesignMode.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function
    ''' <summary>
    ''' Cache flags: once the check completes without an exception, its answer is reused for the
    ''' lifetime of this instance.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    Private m_InDesignMode As Boolean = False
    ''' <summary>
    ''' Friend, so other code in the same assembly can ask as well.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        If m_DesignModeHasBeenChecked Then
            ' Just return what we've previously determined
            Return m_InDesignMode
        End If

        ' Assume we're not in design mode...
        Try
            ' This property raises an exception when hosted in Visual Studio
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                ' LicenseManager reports Designtime while a designer is creating the component;
                ' the answer is read the first time and then reused.
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch e As Exception
            ' Any exception means the control is hosted in a designer
            Return True
        End Try

        ' Reached only when no exception occurred; after an exception the flag stays False, so the
        ' next call repeats the test.
        m_DesignModeHasBeenChecked = True

        Return m_InDesignMode
    End Function
#End Region

#Region "Create GUID"
    ''' <summary>
    ''' Builds the instance key from 16 bytes taken from the cryptographic random generator. The
    ''' string form is the default 36-character hyphenated Guid format.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim g As Guid
        ' Dim bytes(15) gives 16 elements, the exact length the Guid byte-array constructor
        ' requires.
        Dim bytes(15) As Byte

        ' Using disposes the generator after its single fill.
        Using generator As New System.Security.Cryptography.RNGCryptoServiceProvider
            generator.GetBytes(bytes)
        End Using
        g = New Guid(bytes)
        ' This string is the key later passed to AddControlGUID by StartRuntime.
        m_InstanceGUID = g.ToString
    End Sub
#End Region

#Region "Update Data"
    ''' <summary>
    ''' Entry point for updates through ControlUpdateDelegate. Invoke blocks the caller until
    ''' SetFinalValues has finished on the control's thread, so updates for this control run one
    ''' after another.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' Updates that arrive before StartRuntime has succeeded are dropped silently.
        If Not m_InRuntime Then Exit Sub

        'Update Control from another thread
        Try
            ' Invoke throws when the control's handle is not available, among other cases, and the
            ' Catch then hands the path to ModuleOPCSystems.AddRefreshTag. An exception raised
            ' inside SetFinalValues also comes back through Invoke into the same Catch.
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            'Exceptions Queue up and run again
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
        End Try
    End Sub

    ''' <summary>
    ''' Private classification of the boxed value, decided once in SetFinalValues and reused by
    ''' every property branch. Types outside this list are treated as bad quality.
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
    ''' Runs on the control's thread. First it classifies Value and copies it into a typed local;
    ''' then each bound property whose path equals FullTagPath is updated in turn: Text, the five
    ''' ForeColor slots, the five BackColor slots, Enabled, ImageIndex, Left, Top, Width, Height,
    ''' Tag and Visible. One path bound to several properties updates all of them in this one call.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' Left at its default, the first enum member, when quality is bad. Every branch reads it
        ' only under good quality, and good quality here means one of the recognized types below
        ' has set it.
        Dim DataTypeOfTagValue As UpdateDataTypes
        Dim BoolValue As Boolean
        Dim ByteValue As Byte
        Dim DoubleValue As Double
        Dim ShortValue As Short
        Dim IntegerValue As Integer
        Dim LongValue As Long
        Dim SByteValue As SByte
        Dim SingleValue As Single
        Dim StringValue As String
        Dim UShortValue As UShort
        Dim UIntegerValue As UInteger
        Dim ULongValue As ULong

        'Check for Quality Good
        If Quality Then
            'Determine the Data Type of Value
            If Value Is Nothing Then
                ' A Nothing value counts as bad quality for every property this update touches,
                ' even though the source sent it as good.
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then 'VB code
                ' Matching is by exact runtime type with Is, so only these twelve boxed types are
                ' recognized; a Decimal or a Date, for example, falls through to the Else.
                DataTypeOfTagValue = UpdateDataTypes.DoubleFloat
                DoubleValue = CType(Value, Double)
            ElseIf Value.GetType Is GetType(Integer) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.IntegerNumber
                IntegerValue = CType(Value, Integer)
            ElseIf Value.GetType Is GetType(Boolean) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.LogicalDiscrete
                BoolValue = CType(Value, Boolean)
            ElseIf Value.GetType Is GetType(String) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.TextString
                StringValue = CType(Value, String)
            ElseIf Value.GetType Is GetType(Long) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.LongInteger
                LongValue = CType(Value, Long)
            ElseIf Value.GetType Is GetType(ULong) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.ULongInteger
                ULongValue = CType(Value, ULong)
            ElseIf Value.GetType Is GetType(UInteger) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.UIntegerNumber
                UIntegerValue = CType(Value, UInteger)
            ElseIf Value.GetType Is GetType(Short) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.ShortInteger
                ShortValue = CType(Value, Short)
            ElseIf Value.GetType Is GetType(UShort) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.UShortInteger
                UShortValue = CType(Value, UShort)
            ElseIf Value.GetType Is GetType(SByte) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.SByteInteger
                SByteValue = CType(Value, SByte)
            ElseIf Value.GetType Is GetType(Byte) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.ByteInteger
                ByteValue = CType(Value, Byte)
            ElseIf Value.GetType Is GetType(Single) Then 'VB code
                DataTypeOfTagValue = UpdateDataTypes.SingleFloat
                SingleValue = CType(Value, Single)
            Else
                ' Any other type downgrades the update to bad quality in this call only; the
                ' caller's value and stored state are not changed by the check.
                Quality = False
            End If
        End If
        'Update Text Property
        If m_TextTagPath = FullTagPath Then
            ' Timestamp mode is checked first and bypasses quality entirely.
            If m_TextShowTimeStamp Then ' Add TimeStamp to Text
                Try
                    ' A format that ToString rejects leaves the previous Text on screen.
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                    'invalid date format
                End Try
            Else 'TimeStamp = False
                ' Good quality at this point also guarantees that DataTypeOfTagValue was set
                ' above.
                If Quality Then 'Quality good
                    Try
                        ' Each case writes Text; a FormatException or conversion error from any of
                        ' them lands in the Catch and shows the bad-quality text.
                        Select Case DataTypeOfTagValue
                            Case UpdateDataTypes.DoubleFloat
                                Dim DV As Double
                                ' Double always goes through gain and offset, unlike the other
                                ' numeric types; with the defaults, 2.5 stays 2.5 and shows
                                ' "2.500".
                                DV = DoubleValue * m_TextGain + m_TextOffset
                                Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                            Case UpdateDataTypes.IntegerNumber
                                ' Integer keeps its integer format only at gain 1 and offset 0.
                                ' Example: gain 0.1 turns 250 into 25, shown "25.000".
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Integer value...display Integer format
                                    Me.Text = IntegerValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = IntegerValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.LogicalDiscrete
                                ' Booleans use the True/False strings only when unscaled;
                                ' otherwise True counts as 1 and False as 0 before gain and
                                ' offset.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Bool...display True/False Format
                                    If BoolValue Then 'True
                                        Me.Text = m_TextFormatBooleanTrue
                                    Else 'False
                                        Me.Text = m_TextFormatBooleanFalse
                                    End If
                                Else
                                    'Gain or Offset applied, display as Float format
                                    Dim DV As Double
                                    If BoolValue Then
                                        ' Example: True with gain 10 and offset 0 gives 10, shown
                                        ' "10.000".
                                        DV = 1
                                    Else
                                        DV = 0
                                    End If
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.TextString
                                ' Gain and offset never apply to strings; only the composite
                                ' format does.
                                Me.Text = String.Format(m_TextFormatString, StringValue)
                            Case UpdateDataTypes.LongInteger
                                ' Long follows the Integer rule: integer format when unscaled,
                                ' float format after scaling as a Double.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Long value...display as a Integer format
                                    Me.Text = LongValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = LongValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.ULongInteger
                                ' ULong follows the same rule, converted to Double when scaled.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to ULong value...display as a Integer format
                                    Me.Text = ULongValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = ULongValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.UIntegerNumber
                                ' UInteger follows the same rule.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Integer value...display as a Integer format
                                    Me.Text = UIntegerValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = UIntegerValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.ShortInteger
                                ' Short follows the same rule. Example: Short -7 with gain 1 and
                                ' offset 0 shows "-7" with "0".
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Short value...display as a Integer format
                                    Me.Text = ShortValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = ShortValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.UShortInteger
                                ' UShort follows the same rule.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to UShort value...display as a Integer format
                                    Me.Text = UShortValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = UShortValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.SByteInteger
                                ' SByte follows the same rule.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to SByte value...display as a Integer format
                                    Me.Text = SByteValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = SByteValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.ByteInteger
                                ' Byte follows the same rule. Example: Byte 200 with gain 0.5
                                ' shows "100.000".
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Byte value...display as a Integer format
                                    Me.Text = ByteValue.ToString(m_TextFormatInteger) 'Format as a Integer
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = ByteValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                            Case UpdateDataTypes.SingleFloat
                                ' Single differs from Double: unscaled it is formatted directly
                                ' with the float format, scaled it is widened to Double first.
                                If m_TextGain = 1 And m_TextOffset = 0 Then
                                    'No changes to Float value...display as a Float format
                                    Me.Text = SingleValue.ToString(m_TextFormatFloat) 'Format as a float
                                Else
                                    'Gain or Offset applied, display as Float
                                    Dim DV As Double
                                    DV = SingleValue
                                    DV = DV * m_TextGain + m_TextOffset
                                    Me.Text = DV.ToString(m_TextFormatFloat) 'Format as a float
                                End If
                        End Select
                    Catch ex As Exception
                        'Invalid format or conversion...assume bad quality
                        Me.Text = m_TextBadQualityText
                    End Try
                Else 'Quality = Bad
                    ' Bad quality here covers the source's flag as well as Nothing and
                    ' unrecognized types found above.
                    Me.Text = m_TextBadQualityText
                End If
            End If
        End If

        'Figure ForeColor 
        'Check if any tag is assigned to Foreground
        Dim AssignedToForeColor As Boolean = False
        ' Record update for ForeColor slot 1. Each slot keeps its own quality and truth in fields,
        ' so an update for one path is combined with the last known state of the other four.
        ' AssignedToForeColor makes the resolution below run only when this update touched some
        ' ForeColor slot.
        If m_ForeColorTagPath = FullTagPath Then
            AssignedToForeColor = True
            If Quality Then 'Quality = Good
                ' Set before the conversion so that the Catch can clear it again.
                m_ForeColorTagV01Quality = True 'Update records
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            ' Truthiness rule shared by every slot, Enabled and Visible: numbers
                            ' are true when non-zero, strings when non-empty, Booleans as they
                            ' are. Example: 0.0 is false, -0.01 is true.
                            If DoubleValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' An empty string is false; any other text, including "0" or "False",
                            ' is true.
                            If StringValue = "" Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_ForeColorTagV01Quality = False
                End Try
            Else 'Bad Quality
                ' Bad quality changes only the quality flag and leaves the stored truth as it was;
                ' the resolution below never reads the truth of a bad slot.
                m_ForeColorTagV01Quality = False
            End If
        End If
        ' Slot 2 applies the same rules to its own fields. Several slots may share one path, in
        ' which case one update refreshes each of them.
        If m_ForeColorV02TagPath = FullTagPath Then
            AssignedToForeColor = True
            If Quality Then 'Quality = Good
                m_ForeColorTagV02Quality = True 'Update records
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_ForeColorTagV02Quality = False
                End Try
            Else 'Bad Quality
                m_ForeColorTagV02Quality = False
            End If
        End If
        ' Slot 3 record update, with the same rules as slot 1.
        If m_ForeColorV03TagPath = FullTagPath Then
            AssignedToForeColor = True
            If Quality Then 'Quality = Good
                m_ForeColorTagV03Quality = True 'Update records
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_ForeColorTagV03Quality = False
                End Try
            Else 'Bad Quality
                m_ForeColorTagV03Quality = False
            End If
        End If
        ' Slot 4 record update, with the same rules as slot 1.
        If m_ForeColorV04TagPath = FullTagPath Then
            AssignedToForeColor = True
            If Quality Then 'Quality = Good
                m_ForeColorTagV04Quality = True 'Update records
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_ForeColorTagV04Quality = False
                End Try
            Else 'Bad Quality
                m_ForeColorTagV04Quality = False
            End If
        End If
        ' Slot 5 record update, with the same rules as slot 1.
        If m_ForeColorV05TagPath = FullTagPath Then
            AssignedToForeColor = True
            If Quality Then 'Quality = Good
                m_ForeColorTagV05Quality = True 'Update records
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_ForeColorTagV05Quality = False
                End Try
            Else 'Bad Quality
                m_ForeColorTagV05Quality = False
            End If
        End If
        ' The resolution walks slots 1 to 5 in order and stops at the first configured slot that
        ' is bad or true. Empty paths are skipped; a configured slot that has not yet received a
        ' good update still has its quality flag False from construction, so it counts as bad.
        If AssignedToForeColor Then
            Dim AssignBadQualityToForeColor As Boolean = False
            ' These flags start False on every call, so the result is worked out from the stored
            ' slot fields, not from this update alone.
            Dim ForeColorV01IsTrue As Boolean = False
            Dim ForeColorV02IsTrue As Boolean = False
            Dim ForeColorV03IsTrue As Boolean = False
            Dim ForeColorV04IsTrue As Boolean = False
            Dim ForeColorV05IsTrue As Boolean = False
            'Find Color
            AssignBadQualityToForeColor = False
            ' Slot 1 counts only when its path is set.
            If m_ForeColorTagPath <> "" Then 'Check Path 1
                If m_ForeColorTagV01Quality Then 'Check for Good Quality
                    If m_ForeColorTagV01Value Then 'True
                        ForeColorV01IsTrue = True
                    End If
                Else
                    ' A bad slot 1 decides the color even when lower slots are true.
                    AssignBadQualityToForeColor = True
                End If
            End If
            ' Lower slots are examined only when slot 1 is empty, or good and false. Example: slot
            ' 1 good and false, slot 2 bad, slot 3 good and true gives the bad-quality color,
            ' because slot 2 is reached first.
            If Not AssignBadQualityToForeColor And Not ForeColorV01IsTrue Then
                If m_ForeColorV02TagPath <> "" Then 'Check Path 2
                    If m_ForeColorTagV02Quality Then 'Check for Good Quality
                        If m_ForeColorTagV02Value Then 'True
                            ForeColorV02IsTrue = True
                        End If
                    Else
                        AssignBadQualityToForeColor = True
                    End If
                End If
                ' Slot 3 is reached only when slot 2 did not decide either.
                If Not AssignBadQualityToForeColor And Not ForeColorV02IsTrue Then
                    If m_ForeColorV03TagPath <> "" Then 'Check Path 3
                        If m_ForeColorTagV03Quality Then 'Check for Good Quality
                            If m_ForeColorTagV03Value Then 'True
                                ForeColorV03IsTrue = True
                            End If
                        Else
                            AssignBadQualityToForeColor = True
                        End If
                    End If
                    ' Slot 4, under the same condition.
                    If Not AssignBadQualityToForeColor And Not ForeColorV03IsTrue Then
                        If m_ForeColorV04TagPath <> "" Then 'Check Path 4
                            If m_ForeColorTagV04Quality Then 'Check for Good Quality
                                If m_ForeColorTagV04Value Then 'True
                                    ForeColorV04IsTrue = True
                                End If
                            Else
                                AssignBadQualityToForeColor = True
                            End If
                        End If
                        ' Slot 5, last in line.
                        If Not AssignBadQualityToForeColor And Not ForeColorV04IsTrue Then
                            If m_ForeColorV05TagPath <> "" Then 'Check Path 5
                                If m_ForeColorTagV05Quality Then 'Check for Good Quality
                                    If m_ForeColorTagV05Value Then 'True
                                        ForeColorV05IsTrue = True
                                    End If
                                Else
                                    AssignBadQualityToForeColor = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Bad quality beats every true color further down.
            If AssignBadQualityToForeColor Then
                ForeColor = m_ForeColorBadQualityColor
            Else
                ' At most one IsTrue flag can be set, because the walk stops at the first true
                ' slot; the ElseIf chain maps that slot to its color.
                If ForeColorV01IsTrue Then
                    ForeColor = m_ForeColorTrue
                ElseIf ForeColorV02IsTrue Then
                    ForeColor = m_ForeColorV02True
                ElseIf ForeColorV03IsTrue Then
                    ForeColor = m_ForeColorV03True
                ElseIf ForeColorV04IsTrue Then
                    ForeColor = m_ForeColorV04True
                ElseIf ForeColorV05IsTrue Then
                    ForeColor = m_ForeColorV05True
                Else
                    ' Reached when every configured slot is good and false.
                    ForeColor = m_ForeColorFalse 'Color not assigned...Color is false
                End If
            End If
        End If

        'Figure BackColor (First, figure it's quality and value
        Dim AssignedToBackColor As Boolean = False
        ' Record update for BackColor slot 1, mirroring the ForeColor slots but writing its own
        ' fields.
        If m_BackColorTagPath = FullTagPath Then
            AssignedToBackColor = True
            If Quality Then 'Quality = Good
                ' Set before the conversion so that the Catch can clear it again.
                m_BackgroundTagV01Quality = True
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_BackgroundTagV01Quality = False
                End Try
            Else 'Quality = Bad
                ' Bad quality changes only the quality flag; the stored truth stays as it was.
                m_BackgroundTagV01Quality = False
            End If
        End If
        ' BackColor slot 2 record update, with the same rules.
        If m_BackColorV02TagPath = FullTagPath Then
            AssignedToBackColor = True
            If Quality Then 'Quality = Good
                m_BackgroundTagV02Quality = True
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_BackgroundTagV02Quality = False
                End Try
            Else 'Quality = Bad
                m_BackgroundTagV02Quality = False
            End If
        End If
        ' BackColor slot 3 record update, with the same rules.
        If m_BackColorV03TagPath = FullTagPath Then
            AssignedToBackColor = True
            If Quality Then 'Quality = Good
                m_BackgroundTagV03Quality = True
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_BackgroundTagV03Quality = False
                End Try
            Else 'Quality = Bad
                m_BackgroundTagV03Quality = False
            End If
        End If
        ' BackColor slot 4 record update, with the same rules.
        If m_BackColorV04TagPath = FullTagPath Then
            AssignedToBackColor = True
            If Quality Then 'Quality = Good
                m_BackgroundTagV04Quality = True
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_BackgroundTagV04Quality = False
                End Try
            Else 'Quality = Bad
                m_BackgroundTagV04Quality = False
            End If
        End If
        ' BackColor slot 5 record update, with the same rules.
        If m_BackColorV05TagPath = FullTagPath Then
            AssignedToBackColor = True
            If Quality Then 'Quality = Good
                m_BackgroundTagV05Quality = True
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    m_BackgroundTagV05Quality = False
                End Try
            Else 'Quality = Bad
                m_BackgroundTagV05Quality = False
            End If
        End If
        ' Same priority walk as ForeColor. Example: slot 1 empty, slot 2 good and true, slot 3 bad
        ' gives the slot 2 true color, since the walk ends at slot 2.
        If AssignedToBackColor Then
            'Find Color
            Dim AssignBadQualityToBackColor As Boolean = False
            Dim BackColorV01IsTrue As Boolean = False
            Dim BackColorV02IsTrue As Boolean = False
            Dim BackColorV03IsTrue As Boolean = False
            Dim BackColorV04IsTrue As Boolean = False
            Dim BackColorV05IsTrue As Boolean = False
            AssignBadQualityToBackColor = False
            ' An empty slot 1 is passed over rather than treated as bad.
            If m_BackColorTagPath <> "" Then 'Check Path 1
                If m_BackgroundTagV01Quality Then 'Check for Good Quality
                    If m_BackgroundTagV01Value Then 'True
                        BackColorV01IsTrue = True
                    End If
                Else
                    AssignBadQualityToBackColor = True
                End If
            End If
            ' The walk continues only while no slot has decided.
            If Not AssignBadQualityToBackColor And Not BackColorV01IsTrue Then
                If m_BackColorV02TagPath <> "" Then 'Check Path 2
                    If m_BackgroundTagV02Quality Then 'Check for Good Quality
                        If m_BackgroundTagV02Value Then 'True
                            BackColorV02IsTrue = True
                        End If
                    Else
                        AssignBadQualityToBackColor = True
                    End If
                End If
                If Not AssignBadQualityToBackColor And Not BackColorV02IsTrue Then
                    If m_BackColorV03TagPath <> "" Then 'Check Path 3
                        If m_BackgroundTagV03Quality Then 'Check for Good Quality
                            If m_BackgroundTagV03Value Then 'True
                                BackColorV03IsTrue = True
                            End If
                        Else
                            AssignBadQualityToBackColor = True
                        End If
                    End If
                    If Not AssignBadQualityToBackColor And Not BackColorV03IsTrue Then
                        If m_BackColorV04TagPath <> "" Then 'Check Path 4
                            If m_BackgroundTagV04Quality Then 'Check for Good Quality
                                If m_BackgroundTagV04Value Then 'True
                                    BackColorV04IsTrue = True
                                End If
                            Else
                                AssignBadQualityToBackColor = True
                            End If
                        End If
                        If Not AssignBadQualityToBackColor And Not BackColorV04IsTrue Then
                            If m_BackColorV05TagPath <> "" Then 'Check Path 5
                                If m_BackgroundTagV05Quality Then 'Check for Good Quality
                                    If m_BackgroundTagV05Value Then 'True
                                        BackColorV05IsTrue = True
                                    End If
                                Else
                                    AssignBadQualityToBackColor = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'Show Color
            If AssignBadQualityToBackColor Then
                ' Bad quality wins over any true slot further down.
                Me.BackColor = m_BackColorBadQualityColor
            Else 'Quality Fine...now check color options
                If BackColorV01IsTrue Then
                    Me.BackColor = m_BackColorTrue
                ElseIf BackColorV02IsTrue Then
                    Me.BackColor = m_BackColorV02True
                ElseIf BackColorV03IsTrue Then
                    Me.BackColor = m_BackColorV03True
                ElseIf BackColorV04IsTrue Then
                    Me.BackColor = m_BackColorV04True
                ElseIf BackColorV05IsTrue Then
                    Me.BackColor = m_BackColorV05True
                Else
                    ' Every configured slot is good and false.
                    Me.BackColor = m_BackColorFalse 'Color not assigned...Color is false
                End If
            End If
        End If
        'Figure Enabled 
        If m_EnabledTagPath = FullTagPath Then
            ' Enabled has no priority slots; each update writes it directly from this path's
            ' value.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                ' A zero value gives the inverse of m_EnabledOnTrue. Example: with
                                ' m_EnabledOnTrue True, 0.0 disables the label.
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                Me.Enabled = Not m_EnabledOnTrue
                            Else
                                Me.Enabled = m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else 'Quality = Bad
                ' Bad quality, a Nothing value or an unrecognized type all give the configured
                ' bad-quality state.
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If
        'Figure ImageIndex
        If m_ImageIndexTagPath = FullTagPath Then
            ' ImageIndex = Int(Value * Gain) + Offset for every numeric type; Booleans count as 1
            ' or 0 and strings are parsed. A result that the Integer conversion or the Label
            ' rejects throws and is replaced with the bad-quality index.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            Dim BV As Integer
                            ' Int rounds toward negative infinity, then the Double result converts
                            ' to Integer. Example: 3.9 with gain 1 and offset 2 gives 3 + 2 = 5;
                            ' -1.2 with the same settings gives -2 + 2 = 0.
                            BV = Int(DoubleValue * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = BV
                        Case UpdateDataTypes.IntegerNumber
                            Dim BV As Double
                            BV = IntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim BV As Double
                            If BoolValue Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.TextString
                            Dim BV As Double
                            If IsNumeric(StringValue) Then
                                BV = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.LongInteger
                            Dim BV As Double
                            BV = LongValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.ULongInteger
                            Dim BV As Double
                            BV = ULongValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.UIntegerNumber
                            Dim BV As Double
                            BV = UIntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.ShortInteger
                            Dim BV As Double
                            BV = ShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.UShortInteger
                            Dim BV As Double
                            BV = UShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.SByteInteger
                            Dim BV As Double
                            BV = SByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.ByteInteger
                            Dim BV As Double
                            BV = ByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                        Case UpdateDataTypes.SingleFloat
                            Dim FV As Integer
                            FV = Int(SingleValue * m_ImageIndexGain) + m_ImageIndexOffset
                            Me.ImageIndex = FV
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.ImageIndex = m_ImageIndexBadQualityIndex
                End Try
            Else 'Quality = Bad
                ' Bad quality sets the configured bad-quality index.
                Me.ImageIndex = m_ImageIndexBadQualityIndex
            End If
        End If
        'Figure Position.X
        If m_Location_X_TagPath = FullTagPath Then
            ' Left uses the same Int(Value * Gain) + Offset mapping and string rules as
            ' ImageIndex. Example: Integer 40, gain 2 and offset 10 put Left at 90.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            Dim BV As Integer
                            BV = Int(DoubleValue * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = BV
                        Case UpdateDataTypes.IntegerNumber
                            Dim BV As Double
                            BV = IntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim BV As Double
                            If BoolValue Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.TextString
                            Dim BV As Double
                            If IsNumeric(StringValue) Then
                                BV = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.LongInteger
                            Dim BV As Double
                            BV = LongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.ULongInteger
                            Dim BV As Double
                            BV = ULongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.UIntegerNumber
                            Dim BV As Double
                            BV = UIntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.ShortInteger
                            Dim BV As Double
                            BV = ShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.UShortInteger
                            Dim BV As Double
                            BV = UShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.SByteInteger
                            Dim BV As Double
                            BV = SByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.ByteInteger
                            Dim BV As Double
                            BV = ByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                        Case UpdateDataTypes.SingleFloat
                            Dim FV As Integer
                            FV = Int(SingleValue * m_Location_X_Gain) + m_Location_X_Offset
                            Me.Left = FV
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else 'Quality = Bad
                ' Bad quality moves the label to the configured X position.
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If
        'Figure Position.Y
        If m_Location_Y_TagPath = FullTagPath Then
            ' Top follows the same mapping. Example: Single 7.5 with gain 10 and offset 0 gives
            ' Int(75.0) = 75.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            Dim BV As Integer
                            BV = Int(DoubleValue * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = BV
                        Case UpdateDataTypes.IntegerNumber
                            Dim BV As Double
                            BV = IntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim BV As Double
                            If BoolValue Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.TextString
                            Dim BV As Double
                            If IsNumeric(StringValue) Then
                                BV = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.LongInteger
                            Dim BV As Double
                            BV = LongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.ULongInteger
                            Dim BV As Double
                            BV = ULongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.UIntegerNumber
                            Dim BV As Double
                            BV = UIntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.ShortInteger
                            Dim BV As Double
                            BV = ShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.UShortInteger
                            Dim BV As Double
                            BV = UShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.SByteInteger
                            Dim BV As Double
                            BV = SByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.ByteInteger
                            Dim BV As Double
                            BV = ByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                        Case UpdateDataTypes.SingleFloat
                            Dim FV As Integer
                            FV = Int(SingleValue * m_Location_Y_Gain) + m_Location_Y_Offset
                            Me.Top = FV
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else 'Quality = Bad
                ' Bad quality moves the label to the configured Y position.
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If
        'Figure Size.Width
        If m_Size_Width_TagPath = FullTagPath Then
            ' Width follows the same mapping. Example: UShort 120, gain 0.5 and offset 20 give
            ' Int(60.0) + 20 = 80.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            Dim BV As Integer
                            BV = Int(DoubleValue * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = BV
                        Case UpdateDataTypes.IntegerNumber
                            Dim BV As Double
                            BV = IntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim BV As Double
                            If BoolValue Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.TextString
                            Dim BV As Double
                            If IsNumeric(StringValue) Then
                                BV = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.LongInteger
                            Dim BV As Double
                            BV = LongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.ULongInteger
                            Dim BV As Double
                            BV = ULongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.UIntegerNumber
                            Dim BV As Double
                            BV = UIntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.ShortInteger
                            Dim BV As Double
                            BV = ShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.UShortInteger
                            Dim BV As Double
                            BV = UShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.SByteInteger
                            Dim BV As Double
                            BV = SByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.ByteInteger
                            Dim BV As Double
                            BV = ByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                        Case UpdateDataTypes.SingleFloat
                            Dim FV As Integer
                            FV = Int(SingleValue * m_Size_Width_Gain) + m_Size_Width_Offset
                            Me.Width = FV
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else 'Quality = Bad
                ' Bad quality restores the configured width.
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If
        'Figure Size.Height
        If m_Size_Height_TagPath = FullTagPath Then
            ' Height follows the same mapping. Example: Boolean True with gain 30 and offset 0
            ' gives 30.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            Dim BV As Integer
                            BV = Int(DoubleValue * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = BV
                        Case UpdateDataTypes.IntegerNumber
                            Dim BV As Double
                            BV = IntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim BV As Double
                            If BoolValue Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.TextString
                            Dim BV As Double
                            If IsNumeric(StringValue) Then
                                BV = Convert.ToDouble(StringValue)
                            ElseIf StringValue <> "" Then
                                BV = 1
                            Else
                                BV = 0
                            End If
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.LongInteger
                            Dim BV As Double
                            BV = LongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.ULongInteger
                            Dim BV As Double
                            BV = ULongValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.UIntegerNumber
                            Dim BV As Double
                            BV = UIntegerValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.ShortInteger
                            Dim BV As Double
                            BV = ShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.UShortInteger
                            Dim BV As Double
                            BV = UShortValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.SByteInteger
                            Dim BV As Double
                            BV = SByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.ByteInteger
                            Dim BV As Double
                            BV = ByteValue
                            Dim FV As Integer
                            FV = Int(BV * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                        Case UpdateDataTypes.SingleFloat
                            Dim FV As Integer
                            FV = Int(SingleValue * m_Size_Height_Gain) + m_Size_Height_Offset
                            Me.Height = FV
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else 'Quality = Bad
                ' Bad quality restores the configured height.
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If
        'Figure Tag
        If m_TagTagPath = FullTagPath Then
            ' Tag follows Text's timestamp rule, including showing the time on a bad-quality
            ' update.
            If m_TagShowTimeStamp Then ' Add TimeStamp to Tag
                Try
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                    'invalid date format
                End Try
            Else 'TimeStamp = False
                If Quality Then 'Quality good
                    Try
                        Select Case DataTypeOfTagValue
                            Case UpdateDataTypes.DoubleFloat
                                ' Tag takes no gain or offset: Double and Single go straight to
                                ' the float format.
                                Me.Tag = DoubleValue.ToString(m_TagFormatFloat) 'Format as a float
                            Case UpdateDataTypes.IntegerNumber
                                Me.Tag = IntegerValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.LogicalDiscrete
                                If BoolValue Then
                                    Me.Tag = m_TagFormatBooleanTrue
                                Else
                                    Me.Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' String values go into Tag as is, without any format string.
                                Me.Tag = StringValue
                            Case UpdateDataTypes.LongInteger
                                Me.Tag = LongValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.ULongInteger
                                Me.Tag = ULongValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Tag = UIntegerValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.ShortInteger
                                Me.Tag = ShortValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.UShortInteger
                                Me.Tag = UShortValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.SByteInteger
                                Me.Tag = SByteValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.ByteInteger
                                Me.Tag = ByteValue.ToString(m_TagFormatInteger) 'Format as a Integer
                            Case UpdateDataTypes.SingleFloat
                                Me.Tag = SingleValue.ToString(m_TagFormatFloat) 'Format as a float
                        End Select
                    Catch ex As Exception
                        'Invalid format or conversion...assume bad quality
                        Me.Tag = m_TagBadQualityText
                    End Try
                Else 'Quality = Bad
                    ' Bad quality, a Nothing value or an unrecognized type put the bad-quality
                    ' text into Tag.
                    Me.Tag = m_TagBadQualityText
                End If
            End If
        End If
        'Figure Visible
        If m_VisibleTagPath = FullTagPath Then
            ' Visible follows the same truthiness and polarity rules as Enabled.
            If Quality Then 'Quality = Good
                Try
                    Select Case DataTypeOfTagValue
                        Case UpdateDataTypes.DoubleFloat
                            If DoubleValue = 0 Then
                                ' Example: with m_VisibleOnTrue True, 0 hides the label and any
                                ' non-zero value shows it.
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If IntegerValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If BoolValue Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            If StringValue = "" Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If LongValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ULongValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If UIntegerValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ShortValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If UShortValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If SByteValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ByteValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If SingleValue = 0 Then
                                Me.Visible = Not m_VisibleOnTrue
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    'Assume Bad Dataype Conversion...Register Bad Quality
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else 'Quality = Bad
                ' Bad quality, a Nothing value or an unrecognized type all give the configured
                ' visibility.
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If
    End Sub
#End Region

#Region "Update Control Functions"

    ''' <summary>
    ''' Collects the non-empty paths in a fixed order: Text, BackColor, Enabled, ForeColor,
    ''' ImageIndex, Location X, Location Y, Width, Height, Tag, Visible, then BackColor slots 2 to 5
    ''' and ForeColor slots 2 to 5, up to 19 entries. Duplicates are kept, so a path bound to two
    ''' properties appears twice.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' An upper bound of -1 makes a zero-length array, which StartRuntime reads as no paths.
        Dim retval(-1) As String
        If m_TextTagPath <> "" Then
            ' ReDim to the current length adds exactly one element, and the new last index
            ' receives the path. Example: after Text and Enabled the array holds two entries, at 0
            ' and 1.
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_TextTagPath
        End If
        If m_BackColorTagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_BackColorTagPath
        End If
        If m_EnabledTagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_EnabledTagPath
        End If
        If m_ForeColorTagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_ForeColorTagPath
        End If
        If m_ImageIndexTagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_ImageIndexTagPath
        End If
        If m_Location_X_TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        If m_TagTagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_TagTagPath
        End If
        If m_VisibleTagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_VisibleTagPath
        End If
        ' The lower-priority color slots come after Visible; they are passed on even when slot 1
        ' of the same color is empty.
        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If
        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve retval(retval.GetLength(0))
            retval(retval.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If
        Return retval
    End Function
#End Region

#Region "Properties to break old saved settings"
    ''' <summary>
    ''' Last known truth and quality per BackColor slot, kept across updates for the priority walk.
    ''' Quality starts False, so a configured slot counts as bad until its first good update, and
    ''' the path setters clear it again on a runtime change.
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
    ''' The same per-slot record for the five ForeColor slots, written only by the ForeColor record
    ''' updates in SetFinalValues and cleared by the ForeColor path setters.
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

End Class
