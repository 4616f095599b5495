Imports System.Security
Imports System.Security.Cryptography

''' <summary>
''' A GroupBox whose caption, colours, enabled state, position, size, Tag and visibility follow live
''' data points. Each binding switches to its configured fallback while the point's quality is bad.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.GroupBox))> _
Public Class OPCControlsGroupBox

#Region " SyncConnection Properties"
    ''' <summary>
    ''' The setter discards every value and DefaultValue matches the constant getter, so the
    ''' designer never writes this property.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(True), _
    System.ComponentModel.Description("SyncConnection property always enabled.")> _
    Public Property SyncConnection() As Boolean
        Get
            ' Always True whatever was assigned.
            Return True
        End Get
        Set(ByVal Value As Boolean)
            'Does not allow this to be changed, so it is always synchronous
        End Set
    End Property
#End Region

#Region " Text Properties"
    ''' <summary>
    ''' The path whose updates drive the caption. The Editor attribute tells the Properties window
    ''' which UITypeEditor to open for this value, and the value itself is stored as a plain string.
    ''' DefaultValue("") keeps an unbound path out of the generated form code. SetFinalValues
    ''' matches this path against FullTagPath with ordinary VB string equality, so the text must be
    ''' identical to the path the update carries.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Text Property"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystems_Tag() As String
        Get
            ' Returns whatever the setter stored, which is Nothing if Nothing was assigned. VB
            ' string comparison treats that the same as "", both in ListOfTagPaths and in the
            ' matching done in SetFinalValues.
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' At runtime a changed path shows the bad-quality text at once, and it stays until an
            ' update for the new path arrives. The fallback in effect at that moment is used, so
            ' if the hosting form assigns this property before TextOPCSystemsBadQualityText, the
            ' default "?????" appears first. A Nothing value compares equal to "" in VB, so it
            ' counts as unchanged when the path is empty.
            If Value <> m_TextTagPath AndAlso Not IsDesignerHosted() Then
                ' Assigned directly on the thread that calls the setter. Value updates, by
                ' contrast, reach Text through Invoke in SetValues.
                Text = m_TextBadQualityText
            End If
            ' Stored only after the comparison above, because that comparison needs the old path
            ' to tell whether anything changed.
            m_TextTagPath = Value
            ' The path is stored before StartRuntime, so the list it builds already contains the
            ' new path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue attributes in this class must match the field initializers, or the designer
    ''' writes values that were never changed or resets ones that were.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality"), _
    System.ComponentModel.DefaultValue("?????")> _
    Public Property TextOPCSystemsBadQualityText() As String
        Get
            ' Returned as stored. SetFinalValues reads the field directly rather than going
            ' through this getter.
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Nothing is checked here. An empty string is accepted and then shows as a blank
            ' caption while the quality is bad.
            m_TextBadQualityText = Value
            ' Runtime changes to a fallback value do not repaint right away. The new text is used
            ' on the next bad-quality update or on the next change of the tag path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used for Double and Single values only. All integer types use TextOPCSystemsFormatInteger.
    ''' </summary>
    <System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a Float number"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("0.000")> _
    Public Property TextOPCSystemsFormatFloat() As String
        Get
            ' SetFinalValues reads the field at format time, so a change takes effect from the
            ' next update for the Text path.
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Nothing is checked here. Any FormatException raised when this format is applied
            ' surfaces inside SetFinalValues, whose Catch shows the bad-quality text instead.
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Applied to all eight integer types. With "0", 42 shows as "42". With "000", 7 shows as
    ''' "007".
    ''' </summary>
    <System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is an Integer number"), _
    System.ComponentModel.DefaultValue("0"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            ' A standard specifier also works here. For example, "N0" adds the current culture's
            ' group separators, so 12345 shows as "12,345" under an English culture.
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shown as-is. It is not a format string, so braces are not interpreted.
    ''' </summary>
    <System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and True"), _
    System.ComponentModel.DefaultValue("True"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Only a value whose type is exactly Boolean reaches this text. A String such as
            ' "true" is handled as a string and goes through TextOPCSystemsFormatString.
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Counterpart of TextOPCSystemsFormatBooleanTrue, and the Boolean value alone chooses between
    ''' the two. A caption of "Open" for True and "Closed" for False therefore needs both properties
    ''' set.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and False"), _
    System.ComponentModel.DefaultValue("False")> _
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
    ''' Only strings pass through String.Format. Numeric and Boolean values use their own format
    ''' properties.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("{0}"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
    Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            ' The format must contain {0} to show the value. A format with no placeholder, such as
            ' "Running", shows that fixed text for every string value, because String.Format
            ' ignores unused arguments.
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, neither the value nor its quality affects the caption, and only the time stamp is
    ''' shown.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Show Date and Time of value instead of value in Text property"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            ' Switching this on does not rewrite the caption immediately. The next update for the
            ' Text path replaces the caption with that update's time stamp.
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' In a custom date format, "/" and ":" are replaced by the current culture's date and time
    ''' separators.
    ''' </summary>
    <System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
    Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Applied through Date.ToString with the current culture. A standard specifier such as
            ' "G" is also accepted and gives the culture's general date and time pattern.
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " BackColor Properties"
    ''' <summary>
    ''' Level 1 of the BackColor priority walk. Unlike levels 2 to 5, it owns the False and
    ''' bad-quality colours, and all five levels use those two colours.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property")> _
    Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Besides showing the bad-quality colour, this marks level 1 as bad. The next
            ' BackColor recompute then treats the level as unreported until a good value for the
            ' new path arrives.
            If Value <> m_BackColorTagPath AndAlso Not IsDesignerHosted() Then
                BackColor = m_BackColorBadQualityColor
                ' Without this reset, the old path's stored True or False would still decide the
                ' colour after the binding had moved to another path.
                m_BackgroundTagV01Quality = False
            End If
            ' Stored after the quality reset above, so the first good update for the new path is
            ' what restores good quality. m_BackgroundTagV01Value keeps its old content, but the
            ' walk ignores it while the quality flag is False.
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The designer calls ShouldSerialize by naming convention. Returning False when the colour
    ''' equals the field initializer keeps unchanged colours out of the generated form code.
    ''' Color.Equals also compares the known-colour identity, so a custom colour with the same ARGB
    ''' as Lime is still written out.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        ' m_BackColorTrue is an Object holding a boxed Color. This Equals call therefore
        ' dispatches to Color's own Equals override and compares against Lime.
        Return Not m_BackColorTrue.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' Has no DefaultValue attribute. ShouldSerializeBackColorOPCSystemsTrue decides whether the
    ''' designer writes the value. Level 1 True colour, chosen when level 1 is configured, reports
    ''' good quality and holds a nonzero, True or non-empty value.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag value is True")> _
    Public Property BackColorOPCSystemsTrue() As System.Drawing.Color
        Get
            ' The Object field is returned through a Color-typed property, which unboxes the
            ' stored Color.
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Only the boxed Color is stored here. BackColor itself changes on the next recompute,
            ' and only an update for one of the five BackColor paths triggers a recompute.
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default compared here must stay equal to the initializer of m_BackColorFalse, or the
    ''' designer will drop or repeat the value.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        Return Not m_BackColorFalse.Equals(System.Drawing.Color.Red)
    End Function

    ''' <summary>
    ''' Shown when the walk finds neither a True nor a bad configured level. For example, with all
    ''' five levels bound and each reporting 0 with good quality, BackColor becomes this colour.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag value is False")> _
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
    ''' Compared against the initializer of m_BackColorBadQualityColor. The same Yellow is also
    ''' shown for every BackColor level.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_BackColorBadQualityColor.Equals(System.Drawing.Color.Yellow)
    End Function

    ''' <summary>
    ''' Used in two places. It is assigned at once when any of the five BackColor paths changes at
    ''' runtime, and the walk chooses it when it reaches a bad configured level.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorOPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorOPCSystemsBadQualityColor() As System.Drawing.Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Enabled Properties"
    ''' <summary>
    ''' Applies to the GroupBox and, through it, to the child controls it contains.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Enabled Property"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' The same runtime-only guard as in the other path setters. Inside the designer the
            ' Enabled state is left alone, so the form keeps the value set at design time.
            If Value <> m_EnabledTagPath AndAlso Not IsDesignerHosted() Then
                ' The bad-quality state applies as soon as the path changes at runtime, before any
                ' value for the new path is known.
                Enabled = m_EnabledBadQualityEnabled
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Enabled state used while the path has bad quality, after a conversion failure, and
    ''' immediately when the path changes at runtime.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Changing this at runtime does not change Enabled right away. It applies from the
            ' next bad-quality update or the next change of the path.
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Value False inverts the mapping: a zero, False or empty value then enables the control.
    ''' </summary>
    <System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable GroupBox when EnabledOPCSystems_Tag is False."), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' How the value maps: with this True, a True or nonzero value enables and a False or
            ' zero value disables. With this False, the two outcomes swap.
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " ForeColor Properties"
    ''' <summary>
    ''' Level 1 of the ForeColor priority walk. It owns the False and bad-quality colours, which all
    ''' five ForeColor levels use.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property")> _
    Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorTagPath AndAlso Not IsDesignerHosted() Then
                ' Marks ForeColor level 1 as bad so the priority walk cannot reuse the state
                ' stored for the previous path.
                ForeColor = m_ForeColorBadQualityColor
                m_ForeColorTagV01Quality = False
            End If
            ' Stored after the quality reset, as in the BackColor setter. The stale value flag
            ' does no harm, because the walk ignores it until the quality flag becomes True again.
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Compared against the initializer of m_ForeColorTrue.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        Return Not m_ForeColorTrue.Equals(System.Drawing.Color.DarkGreen)
    End Function

    ''' <summary>
    ''' Chosen when ForeColor level 1 is configured, good and True. Level 1 is first in the walk, so
    ''' no lower level can override it.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
    Public Property ForeColorOPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Stored only. ForeColor changes on the next update for any of the five ForeColor
            ' paths.
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Keeps DarkRed, the initializer of m_ForeColorFalse, out of the generated form code. Any
    ''' other colour, including one built from the same ARGB, is written out.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        Return Not m_ForeColorFalse.Equals(System.Drawing.Color.DarkRed)
    End Function

    ''' <summary>
    ''' The fallback ForeColor when the walk finds neither a True nor a bad configured level.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
    Public Property ForeColorOPCSystemsFalse() As System.Drawing.Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Compared against the initializer of m_ForeColorBadQualityColor, which all five ForeColor
    ''' levels share.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_ForeColorBadQualityColor.Equals(System.Drawing.Color.Gray)
    End Function

    ''' <summary>
    ''' Shown immediately when any of the five ForeColor paths changes at runtime, and whenever the
    ''' walk stops at a bad configured level.
    ''' </summary>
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
#End Region

#Region " BackColor Priority Properties"
    ''' <summary>
    ''' Levels 2 to 5 have only a True colour. Their bad-quality and False cases use the level-1
    ''' colours.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' An empty new path also triggers this reset when the old path was not empty. The walk
            ' then skips the level because its path is empty, so the cleared flag has no further
            ' effect.
            If Value <> m_BackColorV02TagPath AndAlso Not IsDesignerHosted() Then
                ' Level 2 is marked bad for the same reason as level 1. The colour shown
                ' immediately is the shared BackColor bad-quality colour.
                BackColor = m_BackColorBadQualityColor
                m_BackgroundTagV02Quality = False
            End If
            m_BackColorV02TagPath = Value
            ' From now on the list that StartRuntime sends contains the new level-2 path. The old
            ' path drops out unless another binding still uses it.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default for each lower BackColor level is the same Lime as level 1, and each level
    ''' compares against its own field.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return Not m_BackColorV02True.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' Chosen only when level 1 is unconfigured, or good and False, and level 2 is good and True.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Stored only. It takes effect on the next BackColor recompute.
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The level-3 path. The walk reaches it only when levels 1 and 2 are each unconfigured, or
    ''' good and False.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue("")> _
    Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime change shows the shared bad-quality colour at once and marks level 3 bad
            ' until the new path reports.
            If Value <> m_BackColorV03TagPath AndAlso Not IsDesignerHosted() Then
                BackColor = m_BackColorBadQualityColor
                m_BackgroundTagV03Quality = False
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Compares against Lime, the initializer of m_BackColorV03True.
    ''' </summary>
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        Return Not m_BackColorV03True.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' Example: level 1 reports 0 with good quality, level 2 is unconfigured and level 3 reports 1
    ''' with good quality. BackColor then becomes this colour.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The level-4 path. The walk reaches it only after levels 1 to 3 have each given neither True
    ''' nor bad quality.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("")> _
    Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime change marks level 4 bad. If levels 1 to 3 stay good and False, the
            ' bad-quality colour then stays until this path reports good quality.
            If Value <> m_BackColorV04TagPath AndAlso Not IsDesignerHosted() Then
                BackColor = m_BackColorBadQualityColor
                m_BackgroundTagV04Quality = False
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lime, matching the initializer of m_BackColorV04True.
    ''' </summary>
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        Return Not m_BackColorV04True.Equals(System.Drawing.Color.Lime)
    End Function

    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The level-5 path, the last level before the False colour applies.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' Marks level 5 bad on a runtime change. Because level 5 is last, it shows the
            ' bad-quality colour only when levels 1 to 4 are all unconfigured, or good and False.
            If Value <> m_BackColorV05TagPath AndAlso Not IsDesignerHosted() Then
                BackColor = m_BackColorBadQualityColor
                m_BackgroundTagV05Quality = False
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        Return Not m_BackColorV05True.Equals(System.Drawing.Color.Lime)
    End Function

    ''' <summary>
    ''' Example: every other level is unconfigured and level 5 reports True with good quality.
    ''' BackColor then becomes this colour.
    ''' </summary>
    <System.ComponentModel.Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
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

#Region " ForeColor Priority Properties"
    ''' <summary>
    ''' Level 2 of the ForeColor walk. Its False and bad-quality cases use the level-1 ForeColor
    ''' colours.
    ''' </summary>
    <System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority")> _
    Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_ForeColorV02TagPath AndAlso Not IsDesignerHosted() Then
                ' Same reset for ForeColor level 2, which shares the bad-quality colour with level
                ' 1.
                ForeColor = m_ForeColorBadQualityColor
                m_ForeColorTagV02Quality = False
            End If
            m_ForeColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default for each lower ForeColor level is DarkGreen, matching its field initializer.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV02True.Equals(System.Drawing.Color.DarkGreen)
    End Function

    ''' <summary>
    ''' Chosen when ForeColor level 1 is unconfigured, or good and False, and level 2 is good and
    ''' True.
    ''' </summary>
    <System.ComponentModel.Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV02OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The level-3 ForeColor path, handled the same way as level 2 but one step later in the walk.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority")> _
    Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime change shows the bad-quality ForeColor and marks level 3 bad until the new
            ' path reports good quality.
            If Value <> m_ForeColorV03TagPath AndAlso Not IsDesignerHosted() Then
                ForeColor = m_ForeColorBadQualityColor
                m_ForeColorTagV03Quality = False
            End If
            m_ForeColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' DarkGreen default for ForeColor level 3.
    ''' </summary>
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV03True.Equals(System.Drawing.Color.DarkGreen)
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV03OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The level-4 ForeColor path. The walk reaches it only after levels 1 to 3 have each given
    ''' neither True nor bad quality.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' The same runtime reset, for ForeColor level 4.
            If Value <> m_ForeColorV04TagPath AndAlso Not IsDesignerHosted() Then
                ForeColor = m_ForeColorBadQualityColor
                m_ForeColorTagV04Quality = False
            End If
            m_ForeColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV04True.Equals(System.Drawing.Color.DarkGreen)
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property ForeColorV04OPCSystemsTrue() As System.Drawing.Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The level-5 ForeColor path, the last level before ForeColorOPCSystemsFalse applies.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority")> _
    Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' A runtime change marks level 5 bad. The walk then shows the bad-quality colour only
            ' while levels 1 to 4 are all unconfigured, or good and False.
            If Value <> m_ForeColorV05TagPath AndAlso Not IsDesignerHosted() Then
                ForeColor = m_ForeColorBadQualityColor
                m_ForeColorTagV05Quality = False
            End If
            m_ForeColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        Return Not m_ForeColorV05True.Equals(System.Drawing.Color.DarkGreen)
    End Function

    <System.ComponentModel.Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False"), _
    System.ComponentModel.Category("OPC Systems")> _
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

#Region " Location Properties"
    ''' <summary>
    ''' The location and size bindings take every supported type, strings included, through the same
    ''' Int(Gain * Value) + Offset mapping.
    ''' </summary>
    <System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.X Property")> _
    Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' Left is measured within the parent's client area, so the fallback position is
            ' relative to the containing form or panel, not to the screen.
            If Value <> m_Location_X_TagPath AndAlso Not IsDesignerHosted() Then
                ' At runtime the control jumps to the fallback position as soon as the path
                ' changes.
                Left = m_Location_X_BadQualityPosition
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default 0 places the control at the parent's left edge while quality is bad.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applied to Left on bad quality, after any conversion failure and on a runtime path
            ' change. A negative value is passed on as is and moves the control partly outside its
            ' parent.
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A gain of 0 pins the position at Offset for every value.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    System.ComponentModel.DefaultValue(1.0)> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' A negative gain reverses the movement. With Gain -1.0, Offset 400 and a value of
            ' 150, Left becomes Int(-150.0) + 400 = 250.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The offset is added after Int, so it is never scaled or truncated. With Gain 0.5, Offset 7
    ''' and a value of 3, Left is Int(1.5) + 7 = 8.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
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
    ''' The Location.Y binding. It drives Top with the same formula and fallback rules that the X
    ''' binding uses for Left.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.Y Property"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("")> _
    Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Location_Y_TagPath AndAlso Not IsDesignerHosted() Then
                ' The fallback Top applies at once on a runtime path change, as with the X
                ' binding.
                Top = m_Location_Y_BadQualityPosition
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Top used while the Y path has bad quality. The default 0 is the parent's top edge.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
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
    ''' The Y gain. A value of 0 pins Top at the Y offset for every update.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    System.ComponentModel.DefaultValue(1.0), _
    System.ComponentModel.Category("OPC Systems")> _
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
    ''' The Y offset is added after truncation. With Gain 1.0, Offset 5 and a value of -0.2, Top is
    ''' Int(-0.2) + 5 = -1 + 5 = 4.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Size Properties"
    ''' <summary>
    ''' The Width binding. An update assigns Width only, and Left, Top and Height are not touched by
    ''' this binding.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Width Property"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("")> _
    Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_Size_Width_TagPath AndAlso Not IsDesignerHosted() Then
                ' The fallback width applies as soon as the path changes at runtime.
                Width = m_Size_Width_BadQualityWidth
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default 100 must stay equal to the initializer of m_Size_Width_BadQualityWidth.
    ''' </summary>
    <System.ComponentModel.DefaultValue(100), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
    Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            ' No range check is made here. This value goes to Width unchanged while the quality is
            ' bad.
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The width gain. With Gain 2.0 and Offset 0, a value of 45.9 gives Int(91.8) = 91.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(1.0), _
    System.ComponentModel.Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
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
    ''' The width offset, added after Int. With Gain 0 it becomes the width for every good-quality
    ''' value.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems")> _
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
    ''' The Height binding. An update assigns Height only, and Left, Top and Width are not touched
    ''' by this binding.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Height Property"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue("")> _
    Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            ' At runtime a changed path applies the fallback height immediately.
            If Value <> m_Size_Height_TagPath AndAlso Not IsDesignerHosted() Then
                Height = m_Size_Height_BadQualityHeight
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Height used while the Height path has bad quality. The default 100 matches
    ''' m_Size_Height_BadQualityHeight.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Height when Size_Height_OPCSystems_Tag Quality is Bad"), _
    System.ComponentModel.DefaultValue(100)> _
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
    ''' The height gain. Booleans count as 1 and 0, so with Gain 10.0 a True value gives a height of
    ''' 10 plus the offset.
    ''' </summary>
    <System.ComponentModel.Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(1.0)> _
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
    ''' The height offset, added after Int, so it is never scaled.
    ''' </summary>
    <System.ComponentModel.Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(0)> _
    Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Tag Properties"
    ''' <summary>
    ''' Binds the control's Tag object, which then holds a String on every update.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Tag Property")> _
    Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            ' At runtime, anything other code placed in Tag is overwritten here, and again by
            ' every later update for this path.
            If Value <> m_TagTagPath AndAlso Not IsDesignerHosted() Then
                ' Tag is overwritten with the fallback text, replacing whatever object it held
                ' before.
                Tag = m_TagBadQualityText
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The text stored in Tag while the quality is bad, after a formatting failure, and on a
    ''' runtime path change.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality"), _
    System.ComponentModel.DefaultValue("?????")> _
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
    ''' The float format for Tag. It is separate from TextOPCSystemsFormatFloat, so Tag can hold
    ''' more digits than the caption shows.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is a Float number"), _
    System.ComponentModel.DefaultValue("0.000")> _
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
    ''' The integer format for Tag, used for all eight integer types.
    ''' </summary>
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

    ''' <summary>
    ''' The string stored in Tag for a Boolean True. As with the caption, it is used exactly as
    ''' written.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True"), _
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

    ''' <summary>
    ''' The string stored in Tag for a Boolean False.
    ''' </summary>
    <System.ComponentModel.DefaultValue("False"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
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
    ''' When True, Tag receives the formatted time stamp on every update for its path, whether the
    ''' quality is good or bad.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("Show Date and Time of value instead of value in Tag property")> _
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
    ''' The date and time format for Tag, independent of TextShowTimeStampFormat.
    ''' </summary>
    <System.ComponentModel.Description("Format of Date and Time of value when TagShowTimeStamp is set to True"), _
    System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Visible Properties"
    ''' <summary>
    ''' The Visible binding. The next update for this path overrides any Visible value the form has
    ''' set.
    ''' </summary>
    <System.ComponentModel.Description("OPC Systems Tag and Parameter for Visible Property"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("OPC Systems")> _
    Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            If Value <> m_VisibleTagPath AndAlso Not IsDesignerHosted() Then
                ' Hides or shows the control as soon as the path changes at runtime, according to
                ' the bad-quality setting.
                Visible = m_VisibleBadQualityVisible
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Visibility used while the quality is bad, after a conversion failure and on a runtime path
    ''' change. With False, the group box and its child controls disappear while the data is
    ''' unavailable.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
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
    ''' Value False inverts the mapping, so the group box shows while the value is zero, False or
    ''' empty.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show GroupBox when VisibleOPCSystems_Tag is False.")> _
    Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' Same mapping as EnabledOPCSystemsOnTrue. With this True, a nonzero value shows the
            ' group box. With this False, a nonzero value hides it.
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property
#End Region

#Region " Private Declarations"
    ''' <summary>
    ''' Identifies this instance in the registration calls. It is set once in Init and never
    ''' changed, so every StartRuntime call and the removal in Dispose use the same key.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set True by the first StartRuntime call that registers a non-empty list. Until then
    ''' UpdateValues drops every update.
    ''' </summary>
    Private m_InRuntime As Boolean

    'Text Properties
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Keep equal to DefaultValue("?????") on TextOPCSystemsBadQualityText.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' The default "0.000" gives three decimals, so 2.5 shows as "2.500".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    ''' <summary>
    ''' The default "0" shows integers without group separators, so 12345 shows as "12345".
    ''' </summary>
    Private m_TextFormatInteger As String = "0"
    ''' <summary>
    ''' The Boolean caption defaults are the words True and False, matching the DefaultValue
    ''' attributes on the two properties.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' The default "{0}" shows a string value unchanged.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    ''' <summary>
    ''' False by default, matching DefaultValue(False) on TextShowTimeStamp.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' Keep equal to the DefaultValue on TextShowTimeStampFormat.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    'BackColor Properties
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' The colours are stored as Object, and assigning one to BackColor or ForeColor converts it
    ''' back to Color at that point.
    ''' </summary>
    Private m_BackColorTrue As Object = System.Drawing.Color.Lime
    ''' <summary>
    ''' Red is the default False colour. ShouldSerializeBackColorOPCSystemsFalse compares against
    ''' it.
    ''' </summary>
    Private m_BackColorFalse As Object = System.Drawing.Color.Red
    ''' <summary>
    ''' Yellow is the default bad-quality colour. ShouldSerializeBackColorOPCSystemsBadQualityColor
    ''' compares against it.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = System.Drawing.Color.Yellow

    'Enabled Properties
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' The default True keeps the control usable while its data point has bad quality.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' With True, a nonzero or True value enables the control.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True

    'ForeColor Properties
    Private m_ForeColorTagPath As String = ""
    ''' <summary>
    ''' DarkGreen, the level-1 ForeColor True colour. Levels 2 to 5 default to the same colour.
    ''' </summary>
    Private m_ForeColorTrue As Object = System.Drawing.Color.DarkGreen
    ''' <summary>
    ''' DarkRed, shown when the ForeColor walk ends without a True.
    ''' </summary>
    Private m_ForeColorFalse As Object = System.Drawing.Color.DarkRed
    ''' <summary>
    ''' Gray, the ForeColor shown for a bad configured level reached by the walk.
    ''' </summary>
    Private m_ForeColorBadQualityColor As Object = System.Drawing.Color.Gray

    'Location.X Properties
    Private m_Location_X_TagPath As String = ""
    ''' <summary>
    ''' Zero places the control at the parent's left edge while the quality is bad.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' With gain 1.0 and offset 0 the position is the value rounded down, so 12.9 gives 12.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1.0
    ''' <summary>
    ''' Offset 0 leaves Int(Gain * Value) unchanged.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0

    'Location.Y Properties
    Private m_Location_Y_TagPath As String = ""
    ''' <summary>
    ''' Fallback Top, 0 by default.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' The Y defaults match the X defaults, gain 1.0 and offset 0, so a value of 30.8 gives a Top
    ''' of 30.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1.0
    Private m_Location_Y_Offset As Integer = 0

    'Size.Width Properties
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' Keep equal to the DefaultValue(100) on Size_Width_OPCSystemsBadQualityWidth.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    ''' <summary>
    ''' With the default gain 1.0 and offset 0, a value of 250.6 gives a width of 250.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1.0
    Private m_Size_Width_Offset As Integer = 0

    'Size.Height Properties
    Private m_Size_Height_TagPath As String = ""
    ''' <summary>
    ''' Fallback height, 100 by default, matching DefaultValue(100) on
    ''' Size_Height_OPCSystemsBadQualityHeight.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 100
    ''' <summary>
    ''' The height gain defaults to 1.0, so a good-quality value of 80 gives a height of 80.
    ''' </summary>
    Private m_Size_Height_Gain As Double = 1.0
    Private m_Size_Height_Offset As Integer = 0

    'Tag Properties
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' The defaults for the Tag binding mirror those of the Text binding, field for field.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' False by default, so Tag receives the value rather than its time stamp.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    'Visible Properties
    Private m_VisibleTagPath As String = ""
    ''' <summary>
    ''' The default True keeps the control visible while its data point has bad quality.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' True by default, so a nonzero or True value shows the group box.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True

    'BackColor Property 2nd Priority
    Private m_BackColorV02TagPath As String = ""
    ''' <summary>
    ''' The level-2 True colour, Lime by default like level 1.
    ''' </summary>
    Private m_BackColorV02True As Object = System.Drawing.Color.Lime

    'BackColor Property 3rd Priority
    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = System.Drawing.Color.Lime

    'BackColor Property 4th Priority
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = System.Drawing.Color.Lime

    'BackColor Property 5th Priority
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = System.Drawing.Color.Lime

    ''' <summary>
    ''' All quality flags start False, so a configured level counts as bad until its first good
    ''' update.
    ''' </summary>
    Private m_BackgroundTagV01Value As Boolean
    ''' <summary>
    ''' The level-1 quality flag. A runtime path change resets it to False, and only a good-quality
    ''' update for that level sets it True.
    ''' </summary>
    Private m_BackgroundTagV01Quality As Boolean
    ''' <summary>
    ''' A value flag means something only while the matching quality flag is True. The walk never
    ''' reads the value flag of a level that is bad.
    ''' </summary>
    Private m_BackgroundTagV02Value As Boolean
    Private m_BackgroundTagV02Quality As Boolean
    Private m_BackgroundTagV03Value As Boolean
    Private m_BackgroundTagV03Quality As Boolean
    Private m_BackgroundTagV04Value As Boolean
    Private m_BackgroundTagV04Quality As Boolean
    Private m_BackgroundTagV05Value As Boolean
    Private m_BackgroundTagV05Quality As Boolean

    'ForeColor Property 2nd Priority
    Private m_ForeColorV02TagPath As String = ""
    Private m_ForeColorV02True As Object = System.Drawing.Color.DarkGreen

    'ForeColor Property 3rd Priority
    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = System.Drawing.Color.DarkGreen

    'ForeColor Property 4th Priority
    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = System.Drawing.Color.DarkGreen

    'ForeColor Property 5th Priority
    Private m_ForeColorV05TagPath As String = ""
    Private m_ForeColorV05True As Object = System.Drawing.Color.DarkGreen

    ''' <summary>
    ''' ForeColor keeps its own set of level flags, independent of the BackColor set, even when both
    ''' bind the same path.
    ''' </summary>
    Private m_ForeColorTagV01Value As Boolean
    ''' <summary>
    ''' The ForeColor level-1 quality flag. The same reset rule applies as for
    ''' m_BackgroundTagV01Quality.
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

    'Delegate Declarations
    Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)
    ''' <summary>
    ''' Both delegates are created once per instance and reused for every update.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' This is the delegate handed over at registration. Updates arrive through it into
    ''' UpdateValues.
    ''' </summary>
    Private ControlUpdateDelegate As New DelegateControlUpdateValues(AddressOf UpdateValues)
#End Region

#Region " Initialization"
    ''' <summary>
    ''' InitializeComponent must run before Init so that components exists before any runtime work.
    ''' </summary>
    Sub New()
        ' In VB the instance field initializers run right after this base call. Every default
        ' above is therefore in place before InitializeComponent and Init run.
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' m_InstanceGUID starts as Nothing, which compares equal to "" in VB, so Init always
        ' creates the GUID on a new instance. The StartRuntime call in Init also fills the
        ' design-mode cache while the constructor runs.
        Init()
    End Sub

    'Add Initilization Code Here
    Private Sub Init()

        '------------------------------------------------
        'Add New Instance GUID
        If m_InstanceGUID = "" Then CreateNewGUID()

        ' Any tag paths the designer serialized are assigned later by the hosting form. Each
        ' assignment goes through a setter that calls StartRuntime again with the fuller list.
        StartRuntime()

    End Sub
#End Region

#Region " Start Connection"
    ''' <summary>
    ''' Called from the constructor and from every property setter. Each call passes the complete
    ''' current list of tag paths under the same instance GUID, so changing any binding property at
    ''' runtime registers again with the new list.
    ''' </summary>
    Private Sub StartRuntime()

        ' In the designer this returns before any registration. The setters still store the paths
        ' there, which is what lets the designer serialize them.
        If IsDesignerHosted() Then Exit Sub
        'If GUID not set, exit
        If m_InstanceGUID = "" Then Exit Sub

        'Create Array of Tag Paths
        Dim TagList() As String = ListOfTagPaths()

        ' At construction every tag path still holds its field initializer "", so the call from
        ' Init never registers. Registration first happens when a setter supplies a non-empty
        ' path, which is usually while the hosting form assigns the designer-serialized
        ' properties.
        If TagList.GetLength(0) > 0 Then

            'Start Runtime
            AddControlGUID(TagList, m_InstanceGUID, ControlUpdateDelegate)
            ' This flag gates UpdateValues and the removal in Dispose. Nothing here sets it back
            ' to False, so clearing every tag path at runtime leaves it True.
            m_InRuntime = True

        End If

    End Sub
#End Region

#Region " Check DesignMode"
    'DesignMode Property of (System.ComponentModel.Component) does not work when testing Class inside same solution
    Private Function IsDesignerHosted() As Boolean
        ' A thin wrapper, so every design-time check in the class goes through the cached answer
        ' of IsInDesignMode.
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' Becomes True once IsInDesignMode has read LicenseManager.UsageMode without an exception.
    ''' From then on the cached answer is returned.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Meaningful only after m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Private m_InDesignMode As Boolean = False
    ''' <summary>
    ''' The answer is computed once and cached. The first call comes from the constructor, through
    ''' Init, StartRuntime and IsDesignerHosted, so the cached value reflects
    ''' LicenseManager.UsageMode while the instance is being created. Moving that first call out of
    ''' the constructor would change when UsageMode is read.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        ' The cached path. Later calls, including those from setters long after construction,
        ' return the first answer even if UsageMode would now read differently.
        If m_DesignModeHasBeenChecked Then Return m_InDesignMode

        Try
            ' LicenseManager.UsageMode reports Designtime while a forms designer creates the
            ' instance, and Runtime in a running application.
            If ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime Then
                m_InDesignMode = True
                ' Exit Try skips the False assignment and continues at the caching step after End
                ' Try.
                Exit Try
            End If
            m_InDesignMode = False
        Catch ex As Exception
            ' The exception path returns True without setting m_DesignModeHasBeenChecked. The
            ' control then behaves as if hosted in a designer (no registration, no fallback values
            ' on tag changes), and the check runs again on the next call.
            Return True
        End Try

        ' Reached on both normal paths, so the answer is cached whether it was True or False.
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function
#End Region

#Region " Create GUID"
    ''' <summary>
    ''' The 16 bytes from the cryptographic generator go into the Guid unchanged, so all 128 bits,
    ''' including the version and variant fields, are random. The string serves as the key for the
    ''' registration and removal calls.
    ''' </summary>
    Private Sub CreateNewGUID()

        Dim NewGuid As Guid

        ' An upper bound of 15 gives 16 elements, the exact length the Guid(Byte()) constructor
        ' requires. Any other length would throw ArgumentException.
        Dim buffer(15) As Byte
        ' The Using block disposes the generator as soon as the bytes are filled.
        Using csprng As New System.Security.Cryptography.RNGCryptoServiceProvider
            ' Fills all 16 bytes with cryptographically random data.
            csprng.GetBytes(buffer)
        End Using
        NewGuid = New Guid(buffer)

        ' Guid.ToString with no argument gives the 36-character "D" form: 32 hexadecimal digits in
        ' five groups separated by hyphens.
        m_InstanceGUID = NewGuid.ToString
    End Sub
#End Region

#Region " Update Values"
    ''' <summary>
    ''' Updates received before the first registration, or while m_InRuntime is False, are dropped
    ''' without being applied.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)

        ' Only this Boolean field is read here. All access to the control is left to SetValues and
        ' Invoke.
        If Not m_InRuntime Then Exit Sub

        SetValues(FullTagPath, Value, Quality, TimeStamp)

    End Sub

    ''' <summary>
    ''' Separate from SetFinalValues so that the marshalling and its failure handling stay in one
    ''' place.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)

        Try
            ' Control.Invoke runs SetFinalValues on the thread that owns the window handle and
            ' blocks the caller until it finishes. Every read and write of the per-level quality
            ' and value flags below therefore happens on the control's own thread.
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            ' Invoke throws when the control has no handle yet or has been disposed. It also
            ' rethrows any exception escaping SetFinalValues. In all of these cases the value is
            ' not applied here, and the path goes to AddRefreshTag instead.
            AddRefreshTag(FullTagPath)
        End Try

    End Sub
#End Region

#Region " Set GroupBox Properties"
    ''' <summary>
    ''' Runs on the control's thread. Each binding whose path equals FullTagPath is handled
    ''' independently, in this order: Text, ForeColor, BackColor, Enabled, Location.X, Location.Y,
    ''' Width, Height, Tag, Visible.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, _
        ByVal Quality As Boolean, ByVal TimeStamp As Date)


        'Check Quality and Set Data
        Dim UpdateType As UpdateDataTypes
        ' UpdateType is left at its default when Quality is False. That default is DoubleFloat
        ' (enum value 0), but every Select Case on it sits inside an If Quality branch, so the
        ' default is never acted on.
        Dim tmpLogicalDiscrete As Boolean
        ' One typed local per supported type. Only the local matching UpdateType is filled, and
        ' the binding blocks below read only that one.
        Dim tmpByteInteger As Byte
        Dim tmpDoubleFloat As Double
        Dim tmpShortInteger As Int16
        Dim tmpIntegerNumber As Int32
        Dim tmpLongInteger As Int64
        Dim tmpSByteInteger As SByte
        Dim tmpSingleFloat As Single
        ' Stays Nothing unless the value is a String, and is read only in the TextString cases.
        Dim tmpTextString As String
        Dim tmpUShortInteger As UInt16
        Dim tmpUIntegerNumber As UInt32
        Dim tmpULongInteger As UInt64
        ' Type matching is exact (GetType Is), with no widening. Decimal, Date, boxed enums,
        ' arrays and any other type fall through to the final Else and are treated as bad quality,
        ' so every binding shows its fallback.
        If Quality Then
            ' A Nothing value with good quality is downgraded to bad quality. No formatting or
            ' conversion below ever sees a null.
            If Value Is Nothing Then
                ' Downgrading here, before any binding block runs, makes every matching binding
                ' take its bad-quality branch for this update.
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                UpdateType = UpdateDataTypes.DoubleFloat
                ' CDbl on a boxed Double only unboxes it. The exact type test above means no
                ' numeric conversion takes place.
                tmpDoubleFloat = CDbl(Value)
            ElseIf Value.GetType Is GetType(Int32) Then
                ' Int32 values use the IntegerNumber branches, which share
                ' TextOPCSystemsFormatInteger with the other integer types.
                UpdateType = UpdateDataTypes.IntegerNumber
                tmpIntegerNumber = CInt(Value)
            ElseIf Value.GetType Is GetType(Boolean) Then
                UpdateType = UpdateDataTypes.LogicalDiscrete
                tmpLogicalDiscrete = CBool(Value)
            ElseIf Value.GetType Is GetType(String) Then
                UpdateType = UpdateDataTypes.TextString
                ' CStr of a String returns the same string. An empty string still has good
                ' quality, and each binding treats it as an empty, False-like value.
                tmpTextString = CStr(Value)
            ElseIf Value.GetType Is GetType(Int64) Then
                UpdateType = UpdateDataTypes.LongInteger
                tmpLongInteger = CLng(Value)
            ElseIf Value.GetType Is GetType(UInt64) Then
                UpdateType = UpdateDataTypes.ULongInteger
                tmpULongInteger = CULng(Value)
            ElseIf Value.GetType Is GetType(UInt32) Then
                UpdateType = UpdateDataTypes.UIntegerNumber
                tmpUIntegerNumber = CUInt(Value)
            ElseIf Value.GetType Is GetType(Int16) Then
                UpdateType = UpdateDataTypes.ShortInteger
                tmpShortInteger = CShort(Value)
            ElseIf Value.GetType Is GetType(UInt16) Then
                UpdateType = UpdateDataTypes.UShortInteger
                tmpUShortInteger = CUShort(Value)
            ElseIf Value.GetType Is GetType(SByte) Then
                UpdateType = UpdateDataTypes.SByteInteger
                tmpSByteInteger = CSByte(Value)
            ElseIf Value.GetType Is GetType(Byte) Then
                UpdateType = UpdateDataTypes.ByteInteger
                tmpByteInteger = CByte(Value)
            ElseIf Value.GetType Is GetType(Single) Then
                UpdateType = UpdateDataTypes.SingleFloat
                tmpSingleFloat = CSng(Value)
            Else
                ' Quality is ByVal, so this downgrade affects only the bindings handled in this
                ' call, not the caller's value.
                Quality = False
            End If
        End If

        'Set Text
        If TextOPCSystems_Tag = FullTagPath Then
            ' The time stamp is shown whatever the quality, so a bad-quality update still replaces
            ' Text with its time stamp. An invalid format string makes ToString throw, and the
            ' empty Catch leaves the previous Text in place.
            If m_TextShowTimeStamp Then
                Try
                    Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                    'Do Nothing
                End Try
            ElseIf Quality Then
                ' One Try covers every type, so a failure in any branch ends with the bad-quality
                ' text.
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Custom numeric format with the current culture's decimal separator.
                            ' With "0.000", a value of 3.14159 gives "3.142", or "3,142" under a
                            ' culture that uses a comma.
                            Text = tmpDoubleFloat.ToString(m_TextFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            ' With the default "0", -7 shows as "-7". With the sectioned format
                            ' "0;(0)" it shows as "(7)".
                            Text = tmpIntegerNumber.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                Text = m_TextFormatBooleanTrue
                            Else
                                Text = m_TextFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' The string value fills placeholder {0}. With "Level: {0} %" and a
                            ' value of "12" the caption becomes "Level: 12 %". A format with a
                            ' placeholder other than {0}, or with an unbalanced brace, throws
                            ' FormatException, and the Catch below shows the bad-quality text.
                            Text = String.Format(m_TextFormatString, tmpTextString)
                        Case UpdateDataTypes.LongInteger
                            ' Int64 values are formatted at full width with no narrowing, so
                            ' 9000000000 shows in full.
                            Text = tmpLongInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            ' A UInt64 up to 18446744073709551615 also shows in full through its
                            ' own ToString.
                            Text = tmpULongInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Text = tmpUIntegerNumber.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Text = tmpShortInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Text = tmpUShortInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Text = tmpSByteInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Text = tmpByteInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            ' Single values use the float format as well, so with "0.000" the
                            ' value 1.5 shows as "1.500".
                            Text = tmpSingleFloat.ToString(m_TextFormatFloat)
                    End Select
                Catch ex As Exception
                    ' Any formatting exception is treated as bad quality for the caption.
                    Text = m_TextBadQualityText
                End Try
            Else
                ' Bad quality, including values downgraded above, shows the fallback text.
                Text = m_TextBadQualityText
            End If
        End If

        'Set ForeColor
        Dim ForeColorColorChecked As Boolean = False
        ' ForeColorColorChecked is set only when the update matches one of the five ForeColor
        ' paths. Updates for other bindings never recompute ForeColor. The same path may be bound
        ' to several properties, so one update can run several of these blocks.
        If ForeColorOPCSystems_Tag = FullTagPath Then
            ' Set before the quality test, so a bad-quality update also triggers the ForeColor
            ' recompute below.
            ForeColorColorChecked = True
            If Quality Then
                ' Quality and value are kept in fields per priority level because each update
                ' carries only one path. The colour decision below combines the latest stored
                ' state of all five levels.
                m_ForeColorTagV01Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Double compared with 0. Both 0.0 and -0.0 give False, and any other
                            ' value, even one as small as 1E-300, gives True.
                            If tmpDoubleFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' For strings, only emptiness is tested, so "0" or "False" count as
                            ' True here.
                            If tmpTextString <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            ' Single values are compared with 0 the same way as Double.
                            If tmpSingleFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' If the conversion fails, this level is marked bad, so the recompute below
                    ' shows the bad-quality colour if this level is reached.
                    m_ForeColorTagV01Quality = False
                End Try

            Else
                ' A bad-quality update clears only the quality flag. The value flag keeps its last
                ' good content but is not read while the quality is False.
                m_ForeColorTagV01Quality = False
            End If
        End If
        ' The level-2 block, with the same logic as level 1 but writing the V02 fields. If the
        ' same path is also bound at level 1, both levels receive the same state from this update.
        If ForeColorV02OPCSystems_Tag = FullTagPath Then
            ForeColorColorChecked = True
            If Quality Then
                m_ForeColorTagV02Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat <> 0 Then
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
        ' The level-3 block, with the same logic as level 1, writing the V03 fields.
        If ForeColorV03OPCSystems_Tag = FullTagPath Then
            ForeColorColorChecked = True
            If Quality Then
                m_ForeColorTagV03Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat <> 0 Then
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
        ' The level-4 block, with the same logic as level 1, writing the V04 fields.
        If ForeColorV04OPCSystems_Tag = FullTagPath Then
            ForeColorColorChecked = True
            If Quality Then
                m_ForeColorTagV04Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat <> 0 Then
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
        ' The level-5 block, with the same logic as level 1, writing the V05 fields.
        If ForeColorV05OPCSystems_Tag = FullTagPath Then
            ForeColorColorChecked = True
            If Quality Then
                m_ForeColorTagV05Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat <> 0 Then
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
        ' Priority resolution runs from level 1 down to level 5. A configured level (non-empty
        ' path) that has bad quality stops the walk and selects the bad-quality colour. The first
        ' configured level holding True selects its colour. Levels with an empty path are skipped.
        ' If the walk ends without a True, ForeColorOPCSystemsFalse applies.
        If ForeColorColorChecked Then
            ' These locals start False on every recompute, so a stale True from a previous update
            ' cannot leak into the choice. Only the fields carry state between updates.
            Dim ForeColorV01Value As Boolean
            Dim ForeColorV02Value As Boolean = False
            Dim ForeColorV03Value As Boolean = False
            Dim ForeColorV04Value As Boolean = False
            Dim ForeColorV05Value As Boolean = False
            ' Becomes True only when the walk reaches a configured level whose quality flag is
            ' False.
            Dim ForeColorQualityBad As Boolean
            ForeColorV01Value = False
            ForeColorQualityBad = False
            ' The quality flags start False, so until a configured level has reported once,
            ' reaching it selects the bad-quality colour. For example, with levels 1 and 2
            ' configured and only level 2 reported, level 1 still counts as bad.
            If m_ForeColorTagPath <> "" Then
                If m_ForeColorTagV01Quality Then
                    If m_ForeColorTagV01Value Then
                        ForeColorV01Value = True
                    End If
                Else
                    ' Level 1 is configured but bad, or has not reported yet. This stops the walk
                    ' at once.
                    ForeColorQualityBad = True
                End If
            End If
            ' A True at a higher level stops the walk before lower levels are looked at. If level
            ' 1 is True and level 2 has bad quality, ForeColor is still ForeColorOPCSystemsTrue.
            If Not ForeColorQualityBad And Not ForeColorV01Value Then
                ' An empty level-2 path skips the level without stopping the walk.
                If m_ForeColorV02TagPath <> "" Then
                    If m_ForeColorTagV02Quality Then
                        If m_ForeColorTagV02Value Then
                            ForeColorV02Value = True
                        End If
                    Else
                        ForeColorQualityBad = True
                    End If
                End If
                ' The nested Ifs implement the walk order. Each deeper level is examined only
                ' while no earlier level has given True or bad quality.
                If Not ForeColorQualityBad And Not ForeColorV02Value Then
                    If m_ForeColorV03TagPath <> "" Then
                        If m_ForeColorTagV03Quality Then
                            If m_ForeColorTagV03Value Then
                                ForeColorV03Value = True
                            End If
                        Else
                            ForeColorQualityBad = True
                        End If
                    End If
                    If Not ForeColorQualityBad And Not ForeColorV03Value Then
                        If m_ForeColorV04TagPath <> "" Then
                            If m_ForeColorTagV04Quality Then
                                If m_ForeColorTagV04Value Then
                                    ForeColorV04Value = True
                                End If
                            Else
                                ForeColorQualityBad = True
                            End If
                        End If
                        ' Level 5 is checked last. If it also gives neither True nor bad quality,
                        ' every flag stays False and the False colour applies.
                        If Not ForeColorQualityBad And Not ForeColorV04Value Then
                            If m_ForeColorV05TagPath <> "" Then
                                If m_ForeColorTagV05Quality Then
                                    If m_ForeColorTagV05Value Then
                                        ForeColorV05Value = True
                                    End If
                                Else
                                    ForeColorQualityBad = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Bad quality takes precedence over every True colour, but only for a bad level
            ' reached by the walk.
            If ForeColorQualityBad Then
                ForeColor = m_ForeColorBadQualityColor
            ElseIf ForeColorV01Value Then
                ' Example: levels 1 and 2 are both good and True. Level 1 wins, and its colour is
                ' shown.
                ForeColor = m_ForeColorTrue
            ElseIf ForeColorV02Value Then
                ForeColor = m_ForeColorV02True
            ElseIf ForeColorV03Value Then
                ForeColor = m_ForeColorV03True
            ElseIf ForeColorV04Value Then
                ForeColor = m_ForeColorV04True
            ElseIf ForeColorV05Value Then
                ForeColor = m_ForeColorV05True
            Else
                ' Reached when every configured level is good and False, as in the BackColor walk.
                ForeColor = m_ForeColorFalse
            End If
        End If

        'Set BackColor
        Dim BackColorColorChecked As Boolean = False
        ' Same scheme as ForeColor. BackColor is recomputed only when the update matches one of
        ' the five BackColor paths, and the per-level state persists in the m_BackgroundTag
        ' fields.
        If m_BackColorTagPath = FullTagPath Then
            ' Set before the quality test, so a bad-quality BackColor update also recomputes the
            ' colour.
            BackColorColorChecked = True
            If Quality Then
                ' Good quality is recorded before the conversion. The Catch below reverts it if
                ' the conversion throws.
                m_BackgroundTagV01Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' A numeric value used as a condition converts to Boolean, nonzero
                            ' being True. This gives the same result as the "<> 0" tests in the
                            ' ForeColor block. For example, 0.0 gives False and -3.5 gives True.
                            If tmpDoubleFloat Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            ' An Int32 used as a condition converts by the same nonzero rule: 0 is
                            ' False, and -1 or 7 is True.
                            If tmpIntegerNumber Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' For strings only emptiness is tested, so "0" counts as True here as
                            ' well.
                            If tmpTextString = "" Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            ' UInt64 converts to Boolean by the same nonzero rule.
                            If tmpULongInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            ' Single follows the same nonzero rule.
                            If tmpSingleFloat Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' Level 1 is marked bad when the conversion throws, so a walk that reaches it
                    ' shows the bad-quality colour.
                    m_BackgroundTagV01Quality = False
                End Try

            Else
                ' A bad-quality update clears only this level's quality flag. Its value flag stays
                ' but is ignored.
                m_BackgroundTagV01Quality = False
            End If
        End If
        ' The level-2 block, with the same conversion rules as level 1, writing the V02 fields.
        If BackColorV02OPCSystems_Tag = FullTagPath Then
            BackColorColorChecked = True
            If Quality Then
                m_BackgroundTagV02Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString = "" Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat Then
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
        ' The level-3 block, with the same rules, writing the V03 fields.
        If BackColorV03OPCSystems_Tag = FullTagPath Then
            BackColorColorChecked = True
            If Quality Then
                m_BackgroundTagV03Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString = "" Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat Then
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
        ' The level-4 block, with the same rules, writing the V04 fields.
        If BackColorV04OPCSystems_Tag = FullTagPath Then
            BackColorColorChecked = True
            If Quality Then
                m_BackgroundTagV04Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString = "" Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat Then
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
        ' The level-5 block, with the same rules, writing the V05 fields.
        If BackColorV05OPCSystems_Tag = FullTagPath Then
            BackColorColorChecked = True
            If Quality Then
                m_BackgroundTagV05Quality = True
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            If tmpDoubleFloat Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If tmpTextString = "" Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat Then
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
        ' Example with levels 1, 2 and 3 configured: level 1 good with 0, level 2 good with 5,
        ' level 3 bad. The walk stops at level 2 and BackColor becomes BackColorV02OPCSystemsTrue,
        ' because level 3 is never reached. If level 1 were bad instead, the bad-quality colour
        ' would show regardless of the others.
        If BackColorColorChecked Then
            ' Per-level results of this walk. At most one of them ends True, because the walk
            ' stops at the first True.
            Dim BackgroundV01Value As Boolean
            Dim BackgroundV02Value As Boolean = False
            Dim BackgroundV03Value As Boolean = False
            Dim BackgroundV04Value As Boolean = False
            Dim BackgroundV05Value As Boolean = False
            ' Exclusive with the value locals: the walk sets either this flag or one value flag,
            ' or neither of them.
            Dim BackgroundQualityBad As Boolean = False
            BackgroundV01Value = False
            ' Uses the field rather than the property for level 1. Both hold the same string.
            If m_BackColorTagPath <> "" Then
                If m_BackgroundTagV01Quality Then
                    If m_BackgroundTagV01Value Then
                        BackgroundV01Value = True
                    End If
                Else
                    ' A bad level 1 ends the walk, so even a good True at level 2 is never
                    ' considered.
                    BackgroundQualityBad = True
                End If
            End If
            If Not BackgroundQualityBad And Not BackgroundV01Value Then
                ' An unconfigured level 2 is passed over, and the walk continues with level 3.
                If m_BackColorV02TagPath <> "" Then
                    If m_BackgroundTagV02Quality Then
                        If m_BackgroundTagV02Value Then
                            BackgroundV02Value = True
                        End If
                    Else
                        BackgroundQualityBad = True
                    End If
                End If
                If Not BackgroundQualityBad And Not BackgroundV02Value Then
                    If m_BackColorV03TagPath <> "" Then
                        If m_BackgroundTagV03Quality Then
                            If m_BackgroundTagV03Value Then
                                BackgroundV03Value = True
                            End If
                        Else
                            BackgroundQualityBad = True
                        End If
                    End If
                    If Not BackgroundQualityBad And Not BackgroundV03Value Then
                        If m_BackColorV04TagPath <> "" Then
                            If m_BackgroundTagV04Quality Then
                                If m_BackgroundTagV04Value Then
                                    BackgroundV04Value = True
                                End If
                            Else
                                BackgroundQualityBad = True
                            End If
                        End If
                        If Not BackgroundQualityBad And Not BackgroundV04Value Then
                            If m_BackColorV05TagPath <> "" Then
                                If m_BackgroundTagV05Quality Then
                                    If m_BackgroundTagV05Value Then
                                        BackgroundV05Value = True
                                    End If
                                Else
                                    BackgroundQualityBad = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Bad quality outranks every True colour once the walk has reached a bad configured
            ' level.
            If BackgroundQualityBad Then
                ' Covers both a bad-quality update and a level that has not reported since its
                ' path was set.
                BackColor = m_BackColorBadQualityColor
            ElseIf BackgroundV01Value Then
                ' Level 1 is good and True, so its colour wins whatever levels 2 to 5 hold.
                BackColor = m_BackColorTrue
            ElseIf BackgroundV02Value Then
                BackColor = m_BackColorV02True
            ElseIf BackgroundV03Value Then
                BackColor = m_BackColorV03True
            ElseIf BackgroundV04Value Then
                BackColor = m_BackColorV04True
            ElseIf BackgroundV05Value Then
                BackColor = m_BackColorV05True
            Else
                ' Reached when every configured level has good quality and holds False, or when no
                ' level path is set at all.
                BackColor = m_BackColorFalse
            End If
        End If

        'Set Enabled
        If EnabledOPCSystems_Tag = FullTagPath Then
            ' EnabledOPCSystemsOnTrue inverts the mapping. With OnTrue False, a value of 0 enables
            ' the group box and a nonzero value disables it. Disabling a GroupBox also makes its
            ' child controls report Enabled False.
            If Quality Then
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example with OnTrue True: a value of 2.5 enables the group box and
                            ' 0.0 disables it.
                            If tmpDoubleFloat Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' For strings only emptiness is tested: "" maps to Not OnTrue, and any
                            ' other text, "0" included, maps to OnTrue.
                            If tmpTextString = "" Then
                                Enabled = Not m_EnabledOnTrue
                            Else
                                Enabled = m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' A conversion failure is handled like bad quality.
                    Enabled = m_EnabledBadQualityEnabled
                End Try

            Else
                ' Bad quality applies the configured fallback state directly, without the OnTrue
                ' inversion.
                Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        'Set Location.X
        If Location_X_OPCSystems_Tag = FullTagPath Then
            ' Location.X = Int(Gain * Value) + Offset. VB Int rounds toward negative infinity.
            ' With Gain 2.0, Offset 10 and a value of 12.7 the result is Int(25.4) + 10 = 35. With
            ' a value of -2.5 and Gain 1.0, Int gives -3.
            If Quality Then
                ' One Try covers the whole conversion, so any overflow or failed assignment ends
                ' in the Catch below.
                Try
                    ' The value widened to Double before the gain is applied.
                    Dim NewX As Double
                    ' After Int the expression holds a whole number, and the Offset is an Integer.
                    ' Assigning the result here therefore changes nothing except outside the
                    ' Integer range, where it throws.
                    Dim NewXFinal As Integer
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Int returns a Double, and assigning the sum to an Integer is a
                            ' narrowing conversion. A result outside the Integer range throws, and
                            ' the Catch moves the control to the bad-quality position.
                            NewXFinal = Int(tmpDoubleFloat * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.IntegerNumber
                            ' An Int32 widens to Double exactly, so nothing is lost before the
                            ' gain is applied.
                            NewX = tmpIntegerNumber
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.LogicalDiscrete
                            ' Booleans map to 1 and 0. With Gain 50 and Offset 10, True places the
                            ' control at 60 and False at 10.
                            If tmpLogicalDiscrete Then
                                NewX = 1
                            Else
                                NewX = 0
                            End If
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.TextString
                            If IsNumeric(tmpTextString) Then
                                NewX = Convert.ToDouble(tmpTextString)
                            ElseIf tmpTextString <> "" Then
                                ' Non-numeric, non-empty text such as "ON" counts as 1. With Gain
                                ' 100 and Offset 0 it places the control at 100.
                                NewX = 1
                            Else
                                NewX = 0
                            End If
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.LongInteger
                            ' Int64 values above 2^53 are rounded when widened to Double.
                            NewX = tmpLongInteger
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.ULongInteger
                            ' UInt64 values above the Double's exact range lose low digits here.
                            ' Large results end in the Integer overflow handled by the Catch.
                            NewX = tmpULongInteger
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.UIntegerNumber
                            NewX = tmpUIntegerNumber
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.ShortInteger
                            NewX = tmpShortInteger
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.UShortInteger
                            NewX = tmpUShortInteger
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.SByteInteger
                            NewX = tmpSByteInteger
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.ByteInteger
                            NewX = tmpByteInteger
                            NewXFinal = Int(NewX * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                        Case UpdateDataTypes.SingleFloat
                            ' The Single multiplied by the Double gain is evaluated in Double
                            ' before Int is applied.
                            NewXFinal = Int(tmpSingleFloat * m_Location_X_Gain) + m_Location_X_Offset
                            Left = NewXFinal
                    End Select
                Catch ex As Exception
                    ' Any exception in the conversion or in setting Left is handled like bad
                    ' quality.
                    Left = m_Location_X_BadQualityPosition
                End Try

            Else
                ' Bad quality uses the fixed fallback position. Gain and offset are not applied to
                ' it.
                Left = m_Location_X_BadQualityPosition
            End If
        End If

        'Set Location.Y
        If Location_Y_OPCSystems_Tag = FullTagPath Then
            ' Same mapping as Location.X, applied to Top with the Y gain and offset.
            If Quality Then
                ' A single Try, as in the X block, so every failure ends at the fallback Top.
                Try
                    Dim NewY As Double
                    Dim NewYFinal As Integer
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: Gain 1.5, Offset 0 and a value of 9 give Int(13.5) = 13.
                            NewYFinal = Int(tmpDoubleFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.IntegerNumber
                            NewY = tmpIntegerNumber
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                NewY = 1
                            Else
                                NewY = 0
                            End If
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.TextString
                            If IsNumeric(tmpTextString) Then
                                ' Numeric text such as "42" is parsed first and then scaled like
                                ' any other number.
                                NewY = Convert.ToDouble(tmpTextString)
                            ElseIf tmpTextString <> "" Then
                                NewY = 1
                            Else
                                NewY = 0
                            End If
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.LongInteger
                            NewY = tmpLongInteger
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.ULongInteger
                            NewY = tmpULongInteger
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.UIntegerNumber
                            NewY = tmpUIntegerNumber
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.ShortInteger
                            NewY = tmpShortInteger
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.UShortInteger
                            NewY = tmpUShortInteger
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.SByteInteger
                            NewY = tmpSByteInteger
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.ByteInteger
                            NewY = tmpByteInteger
                            NewYFinal = Int(NewY * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                        Case UpdateDataTypes.SingleFloat
                            NewYFinal = Int(tmpSingleFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                            Top = NewYFinal
                    End Select
                Catch ex As Exception
                    Top = m_Location_Y_BadQualityPosition
                End Try

            Else
                ' Bad quality sets Top to its fallback without using the gain or the offset.
                Top = m_Location_Y_BadQualityPosition
            End If
        End If

        'Set Size Width
        If Size_Width_OPCSystems_Tag = FullTagPath Then
            ' Width = Int(Gain * Value) + Offset. With Gain 0.5, Offset 20 and a value of 301, the
            ' width is Int(150.5) + 20 = 170.
            If Quality Then
                Try
                    Dim tmpWidth As Double
                    Dim NewWidth As Integer
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: Gain 1.0, Offset 0 and a value of 99.99 give a width of 99,
                            ' because Int rounds toward negative infinity.
                            NewWidth = Int(tmpDoubleFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.IntegerNumber
                            tmpWidth = tmpIntegerNumber
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                ' A Boolean True counts as 1. With Gain 200 and Offset 50 the
                                ' width is 250, and False gives 50.
                                tmpWidth = 1
                            Else
                                tmpWidth = 0
                            End If
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.TextString
                            ' Strings follow the same rule as the location bindings: a numeric
                            ' string is converted, other non-empty text is 1, and the empty string
                            ' is 0.
                            If IsNumeric(tmpTextString) Then
                                tmpWidth = Convert.ToDouble(tmpTextString)
                            ElseIf tmpTextString <> "" Then
                                tmpWidth = 1
                            Else
                                tmpWidth = 0
                            End If
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.LongInteger
                            tmpWidth = tmpLongInteger
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.ULongInteger
                            tmpWidth = tmpULongInteger
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.UIntegerNumber
                            tmpWidth = tmpUIntegerNumber
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.ShortInteger
                            tmpWidth = tmpShortInteger
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.UShortInteger
                            tmpWidth = tmpUShortInteger
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.SByteInteger
                            tmpWidth = tmpSByteInteger
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.ByteInteger
                            tmpWidth = tmpByteInteger
                            NewWidth = Int(tmpWidth * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                        Case UpdateDataTypes.SingleFloat
                            NewWidth = Int(tmpSingleFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                            Width = NewWidth
                    End Select
                Catch ex As Exception
                    ' A failure anywhere in the conversion falls back to the configured
                    ' bad-quality width.
                    Width = m_Size_Width_BadQualityWidth
                End Try

            Else
                ' Bad quality sets the fallback width directly.
                Width = m_Size_Width_BadQualityWidth
            End If
        End If

        'Set Size Height
        If Size_Height_OPCSystems_Tag = FullTagPath Then
            ' Same mapping as Width, applied to Height with the height gain and offset.
            If Quality Then
                Try
                    Dim tmpHeight As Double
                    Dim NewHeight As Integer
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: Gain 1.0, Offset 20 and a value of 0.5 give Int(0.5) + 20 =
                            ' 20.
                            NewHeight = Int(tmpDoubleFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.IntegerNumber
                            tmpHeight = tmpIntegerNumber
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                tmpHeight = 1
                            Else
                                tmpHeight = 0
                            End If
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.TextString
                            If IsNumeric(tmpTextString) Then
                                tmpHeight = Convert.ToDouble(tmpTextString)
                            ElseIf tmpTextString <> "" Then
                                tmpHeight = 1
                            Else
                                tmpHeight = 0
                            End If
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.LongInteger
                            tmpHeight = tmpLongInteger
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.ULongInteger
                            tmpHeight = tmpULongInteger
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.UIntegerNumber
                            tmpHeight = tmpUIntegerNumber
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.ShortInteger
                            tmpHeight = tmpShortInteger
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.UShortInteger
                            tmpHeight = tmpUShortInteger
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.SByteInteger
                            tmpHeight = tmpSByteInteger
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.ByteInteger
                            tmpHeight = tmpByteInteger
                            NewHeight = Int(tmpHeight * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                        Case UpdateDataTypes.SingleFloat
                            NewHeight = Int(tmpSingleFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                            Height = NewHeight
                    End Select
                Catch ex As Exception
                    Height = m_Size_Height_BadQualityHeight
                End Try

            Else
                ' Bad quality sets the fallback height directly.
                Height = m_Size_Height_BadQualityHeight
            End If
        End If

        'Set Tag
        If TagOPCSystems_Tag = FullTagPath Then
            ' As with Text, the time stamp replaces the value whatever the quality, and an invalid
            ' format leaves Tag unchanged.
            If m_TagShowTimeStamp Then
                Try
                    ' Tag again receives a String, formatted with TagShowTimeStampFormat.
                    Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                    'Do Nothing
                End Try
            ElseIf Quality Then
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Tag receives a formatted String, never the numeric value itself, so
                            ' code reading Tag gets text in the current culture.
                            Tag = tmpDoubleFloat.ToString(m_TagFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            ' An Int32 formatted with the Tag integer format: 42 with "0000" gives
                            ' "0042".
                            Tag = tmpIntegerNumber.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                Tag = m_TagFormatBooleanTrue
                            Else
                                Tag = m_TagFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' Strings are stored unformatted. There is no string format property
                            ' for Tag, unlike TextOPCSystemsFormatString.
                            Tag = tmpTextString
                        Case UpdateDataTypes.LongInteger
                            Tag = tmpLongInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            Tag = tmpULongInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Tag = tmpUIntegerNumber.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Tag = tmpShortInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Tag = tmpUShortInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Tag = tmpSByteInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Tag = tmpByteInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            ' A Single formatted with the Tag float format: 2.26 with "0.0" gives
                            ' "2.3".
                            Tag = tmpSingleFloat.ToString(m_TagFormatFloat)
                    End Select
                Catch ex As Exception
                    ' A formatting failure stores the bad-quality text, just as bad quality does.
                    Tag = m_TagBadQualityText
                End Try

            Else
                Tag = m_TagBadQualityText
            End If
        End If

        'Set Visible
        If VisibleOPCSystems_Tag = FullTagPath Then
            ' VisibleOPCSystemsOnTrue inverts the mapping in the same way as Enabled. Hiding the
            ' GroupBox also hides its child controls.
            If Quality Then
                Try
                    Select Case UpdateType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example with OnTrue True: a value of 0.5 shows the group box and 0.0
                            ' hides it.
                            If tmpDoubleFloat <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If tmpIntegerNumber <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If tmpLogicalDiscrete Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' For strings only emptiness is tested, so "0" counts as True.
                            If tmpTextString <> "" Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If tmpLongInteger <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If tmpULongInteger <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If tmpUIntegerNumber <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If tmpShortInteger <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If tmpUShortInteger <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If tmpSByteInteger <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If tmpByteInteger <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If tmpSingleFloat <> 0 Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' A conversion failure is handled like bad quality.
                    Visible = m_VisibleBadQualityVisible
                End Try

            Else
                ' Bad quality applies the configured visibility directly, without the OnTrue
                ' inversion.
                Visible = m_VisibleBadQualityVisible
            End If
        End If

    End Sub
#End Region

#Region " Create List of Tag Paths"
    ''' <summary>
    ''' Builds the list in a fixed order: Text, BackColor, Enabled, ForeColor, X, Y, Width, Height,
    ''' Tag, Visible, then BackColor levels 2 to 5 and ForeColor levels 2 to 5, up to 18 entries.
    ''' Empty paths are skipped and duplicates are kept.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' Declared with upper bound -1, which gives a zero-length array, so StartRuntime sees a
        ' length of 0 when nothing is bound.
        Dim TagList(-1) As String
        If m_TextTagPath <> "" Then
            ' Grows the array by one element, keeping the existing entries, and the new path goes
            ' into the last slot.
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_TextTagPath
        End If
        ' Example: with Text bound to A and BackColor bound to B the list is {A, B}. Binding
        ' Enabled to A as well gives {A, B, A}.
        If m_BackColorTagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_BackColorTagPath
        End If
        If m_EnabledTagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_EnabledTagPath
        End If
        If m_ForeColorTagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_ForeColorTagPath
        End If
        If m_Location_X_TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        If m_TagTagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_TagTagPath
        End If
        If m_VisibleTagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_VisibleTagPath
        End If
        ' Priority levels are appended after all ten level-1 bindings. BackColor level 2 therefore
        ' comes after Visible, even though it belongs with BackColor.
        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        ' ForeColor levels 2 to 5 close the list, after the BackColor levels.
        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If
        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve TagList(TagList.GetLength(0))
            TagList(TagList.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If
        ' Returns the zero-length array, never Nothing, when no path is set.
        Return TagList
    End Function
#End Region

    ''' <summary>
    ''' DoubleFloat is 0 and is therefore the default of an unassigned UpdateDataTypes variable.
    ''' Every read of UpdateType in SetFinalValues is guarded by Quality.
    ''' </summary>
    Private Enum UpdateDataTypes
        DoubleFloat
        SingleFloat
        ''' <summary>
        ''' The member names pair with the types tested in SetFinalValues: SByteInteger for SByte,
        ''' ByteInteger for Byte, ShortInteger for Int16, and so on.
        ''' </summary>
        SByteInteger
        ByteInteger
        ShortInteger
        UShortInteger
        IntegerNumber
        UIntegerNumber
        LongInteger
        ULongInteger
        ''' <summary>
        ''' Marks values whose type is exactly Boolean.
        ''' </summary>
        LogicalDiscrete
        ''' <summary>
        ''' Marks String values. An empty string still has this type, and each binding handles it as
        ''' an empty, False-like value.
        ''' </summary>
        TextString
    End Enum
End Class
