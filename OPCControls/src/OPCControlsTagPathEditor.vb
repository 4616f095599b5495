' Provides a modal property-grid editor for an OPC tag path string. EditValue reads the current
' value into a new browse form: a leading \\node\ prefix sets the form's last server node, and a
' value containing the DirectOPC: marker is split into tag, update rate, data type, access path
' and keep-on-scan fields, each ending at the next ":DirectOPC". It then shows the form through
' the designer's editor service. On OK it returns the form's final tag text; otherwise it returns
' the original value. The form is created for each edit and disposed once the dialog closes.
Imports System
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Public Class OPCControlsTagPathEditor
    Inherits UITypeEditor

    ' Class to add a specific interface for an OPC item property in DirectOPC

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' Modal makes the property grid show an ellipsis button that calls EditValue to open a
        ' dialog, rather than a drop-down.
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' Without a designer context, an instance or a service provider, no dialog can be shown,
        ' so the property is left exactly as it was.
        If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
            Return value
        End If
        Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        If editorService Is Nothing Then
            Return value
        End If
        ' The form must exist before parsing, because parsing writes straight into its controls.
        Dim form As FormBrowseTagParameterOPCControls = New FormBrowseTagParameterOPCControls

        ' The original object, which may be Nothing, is kept so that a cancelled dialog returns it
        ' untouched rather than a string form of it.
        Dim RetValNoData = value

        Dim ExsistingOPCTagString As String
        ' A Nothing value skips parsing and leaves every form control at its default.
        If value Is Nothing Then
            ExsistingOPCTagString = ""
        Else
            Try
                ExsistingOPCTagString = value.ToString

                ' get Last Server that Was Selected for Tag
                If ExsistingOPCTagString.StartsWith("\\") Then
                    Dim TempStr = ExsistingOPCTagString
                    TempStr = TempStr.Remove(0, 2)
                    ' For example, "\\Node1\Srv.Item" becomes "Node1\Srv.Item" after the two
                    ' leading backslashes are removed. Pos is then 5, and Remove(5) leaves
                    ' "Node1". When Pos is 0 or -1 (an empty node or no second backslash), the
                    ' node is cleared instead.
                    Dim Pos = TempStr.IndexOf("\")
                    If Pos > 0 Then
                        TempStr = TempStr.Remove(Pos)
                        form.LastServiceNodeForDirectOPCTextUpdate = TempStr
                    Else
                        form.LastServiceNodeForDirectOPCTextUpdate = ""
                    End If
                Else
                    form.LastServiceNodeForDirectOPCTextUpdate = ""
                End If
                ' End Get server

                If ExsistingOPCTagString.Contains("DirectOPC:") = True Then
                    Dim DirectOPCTag As String = ""
                    ' These defaults stand when a field is absent. A missing data type falls
                    ' through to Case Else below, which selects index 18.
                    Dim DirectOPCUpdateRate As Double = 1
                    Dim DirectOPCAccessPath As String = ""
                    Dim DirectOPCDataType As String = "ObjectType"
                    Dim DirectOPCTagOnScanListAndThread As Boolean = True
                    Dim Pos As Integer
                    'get direct opc item first
                    Dim TempItem = ExsistingOPCTagString
                    Pos = TempItem.IndexOf("DirectOPC:")
                    ' Adding 10 skips the length of "DirectOPC:". For
                    ' "DirectOPC:Tank.Level:DirectOPCUpdateRate:500", this leaves
                    ' "Tank.Level:DirectOPCUpdateRate:500", and the cut at ":DirectOPC" gives the
                    ' tag "Tank.Level". Any \\node prefix before the marker is therefore not part
                    ' of the tag.
                    TempItem = TempItem.Substring(Pos + 10)
                    If TempItem.Contains(":DirectOPC") Then
                        Pos = TempItem.IndexOf(":DirectOPC")
                        DirectOPCTag = TempItem.Remove(Pos)
                    Else
                        DirectOPCTag = TempItem
                    End If

                    'get direct opc update rate item 
                    If ExsistingOPCTagString.Contains(":DirectOPCUpdateRate:") Then
                        ' Each later field is searched in the whole string, so the fields can
                        ' appear in any order. Each value ends at the next ":DirectOPC", or at the
                        ' end of the string when none follows.
                        Pos = ExsistingOPCTagString.IndexOf(":DirectOPCUpdateRate:")
                        ' 21 is the length of ":DirectOPCUpdateRate:". In the example above this
                        ' leaves "500", which converts to 500. Text that does not parse, read with
                        ' the current culture, falls back to 1.
                        TempItem = ExsistingOPCTagString.Substring(Pos + 21)
                        If TempItem.Contains(":DirectOPC") Then
                            Pos = TempItem.IndexOf(":DirectOPC")
                            TempItem = TempItem.Remove(Pos)
                            Try
                                DirectOPCUpdateRate = Convert.ToDouble(TempItem)
                            Catch ex As Exception
                                DirectOPCUpdateRate = 1
                            End Try
                        Else
                            Try
                                DirectOPCUpdateRate = Convert.ToDouble(TempItem)
                            Catch ex As Exception
                                DirectOPCUpdateRate = 1
                            End Try
                        End If
                    End If

                    'get direct opc datatype item if any
                    If ExsistingOPCTagString.Contains(":DirectOPCDataType:") Then
                        Pos = ExsistingOPCTagString.IndexOf(":DirectOPCDataType:")
                        ' 19 is the length of ":DirectOPCDataType:". The text is kept as is and is
                        ' only matched against the names below.
                        TempItem = ExsistingOPCTagString.Substring(Pos + 19)
                        If TempItem.Contains(":DirectOPC") Then
                            Pos = TempItem.IndexOf(":DirectOPC")
                            TempItem = TempItem.Remove(Pos)
                            DirectOPCDataType = TempItem
                        Else
                            DirectOPCDataType = TempItem
                        End If
                    End If

                    'get direct opc access path if any
                    If ExsistingOPCTagString.Contains(":DirectOPCAccessPath:") Then
                        Pos = ExsistingOPCTagString.IndexOf(":DirectOPCAccessPath:")
                        ' 21 is the length of ":DirectOPCAccessPath:". An access path that itself
                        ' contains ":DirectOPC" would be cut short at that point.
                        TempItem = ExsistingOPCTagString.Substring(Pos + 21)
                        If TempItem.Contains(":DirectOPC") Then
                            Pos = TempItem.IndexOf(":DirectOPC")
                            TempItem = TempItem.Remove(Pos)
                            DirectOPCAccessPath = TempItem
                        Else
                            DirectOPCAccessPath = TempItem
                        End If
                    End If

                    ' write data to form components
                    form.TextBoxTag.Text = DirectOPCTag
                    form.TextBoxDirectOPCAccessPath.Text = DirectOPCAccessPath
                    form.TextBoxDirectOPCUpdateRate.Text = (DirectOPCUpdateRate).ToString
                    ' The indexes assume the combo box lists these 19 types in exactly this order,
                    ' so reordering its items requires changing these numbers.
                    Select Case DirectOPCDataType
                        Case "Double Float"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 0
                        Case "Single Float"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 1
                        Case "Signed Byte"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 2
                        Case "Unsigned Byte"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 3
                        Case "Short Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 4
                        Case "Unsigned Short Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 5
                        Case "Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 6
                        Case "Unsigned Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 7
                        Case "Long Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 8
                        Case "Unsigned Long Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 9
                        Case "Boolean"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 10
                        Case "String"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 11
                        Case "Array Double"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 12
                        Case "Array Integer"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 13
                        Case "Array String"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 14
                        Case "Array Single"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 15
                        Case "Array Byte"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 16
                        Case "Array Bool"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 17
                        Case "Object Type"
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 18
                        Case Else
                            form.ComboBoxDirectOPCDataType.SelectedIndex = 18
                    End Select

                    If ExsistingOPCTagString.Contains(":DirectOPCKeepOPCItemOnScan:") Then
                        Pos = ExsistingOPCTagString.IndexOf(":DirectOPCKeepOPCItemOnScan:")
                        ' 28 is the length of ":DirectOPCKeepOPCItemOnScan:". Convert.ToBoolean
                        ' accepts "True" or "False" in any letter case, and any other text falls
                        ' back to True.
                        TempItem = ExsistingOPCTagString.Substring(Pos + 28)
                        If TempItem.Contains(":DirectOPC") Then
                            Pos = TempItem.IndexOf(":DirectOPC")
                            TempItem = TempItem.Remove(Pos)
                            Try
                                DirectOPCTagOnScanListAndThread = Convert.ToBoolean(TempItem)
                            Catch ex As Exception
                                DirectOPCTagOnScanListAndThread = True
                            End Try
                        Else
                            Try
                                DirectOPCTagOnScanListAndThread = Convert.ToBoolean(TempItem)
                            Catch ex As Exception
                                DirectOPCTagOnScanListAndThread = True
                            End Try
                        End If
                    End If

                    form.CheckBoxKeepOnScan.Checked = DirectOPCTagOnScanListAndThread
                    ' Setting this last marks the form as holding a DirectOPC item after all of
                    ' its fields are filled.
                    form.CheckBoxDirectOPC.Checked = True
                Else
                    ' A plain tag goes into the tag box verbatim, including any \\node prefix,
                    ' which was also read into the last server node above.
                    form.TextBoxTag.Text = ExsistingOPCTagString
                    form.CheckBoxDirectOPC.Checked = False
                End If
            Catch ex As Exception
                ' Any failure during parsing resets the form to an empty, non-direct tag. This
                ' covers a ToString that throws or a SelectedIndex beyond the combo box's items. A
                ' last server node already set is kept.
                form.TextBoxTag.Text = ""
                form.CheckBoxDirectOPC.Checked = False
            End Try
        End If

        Try
            ' Showing the dialog through the editor service parents it to the designer rather than
            ' opening a free window.
            Dim result As DialogResult = editorService.ShowDialog(form)
            If (result = DialogResult.OK) Then
                ' The result is the form's composed final tag text, not the tag box, so building
                ' the DirectOPC string back from its fields is left to the form.
                Return form.TextBoxFinalTag.Text
            Else
                Return RetValNoData
            End If
        Finally
            ' Finally disposes the form on every path, including when ShowDialog throws.
            form.Dispose()
        End Try

    End Function
End Class
