' Converts one control definition from the old form-definition format into the matching new
' properties object, chosen by the control's type string. convertControl creates that properties
' instance and copies the layout and appearance fields that every handled type shares. It then
' maps the type-specific fields, many of which the old format packs into its generic Value,
' DefaultValue and NextPlace fields. For buttons it asks ScriptButton whether DefaultValue carries
' a script. Failures are logged through velvivanLogger rather than thrown, and the caller gets
' Nothing when no object could be built.
Imports PririLia
Imports System.Windows.Forms

Public Class ConvertOld2New

    ''' <summary>
    ''' Returns a new properties object for the old definition, or Nothing when the type is
    ''' "NotSet", is not recognised, or an exception escapes the type-specific mapping; callers must
    ''' therefore check for Nothing before using the result.
    ''' </summary>
    Shared Function convertControl(ByVal pCD As eaFormsFDConvertor.OldFormDefinitions.ControlDefinition) As I_ControlProperties
        ' Built before the Try so the outer Catch can log which control was being converted when
        ' something failed.
        Dim lCaption As String = pCD.Name & " of type " & pCD.ControlType
        Try
            ' Declared as Object so one variable can hold any of the properties classes; every
            ' member access below is late bound and resolved at run time by name, which is why
            ' differing capitalisation such as Action and action reaches the same member.
            Dim buffer As Object = Nothing
            velvivanLogger.DebugWrite("Processing control " & pCD.Name & " of type " & pCD.ControlType)

            ' Visual Basic Case blocks never fall through, so each branch below sets only its own
            ' fields and nothing from the next branch.
            Select Case pCD.ControlType
                Case "NotSet"
                    ' buffer stays Nothing here, so an untyped control yields Nothing without
                    ' raising an error.
                    velvivanLogger.write("Control with no type = " & pCD.ControlType)
                Case "eaformslabel"
                    buffer = New ControlProperties.LabelProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    ' Old definitions store colours as hex RGB strings; each one is converted to a
                    ' System.Drawing colour before assignment, and this is repeated in every
                    ' branch.
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    ' A Nothing Text compares equal to "" in Visual Basic, so both empty and
                    ' missing text fall back to Value; for example Text "" and Value "Name:" gives
                    ' "Name:".
                    buffer.DisplayText = If(pCD.Text <> "", pCD.Text, pCD.Value)
                    buffer.BorderStyle = pCD.BorderStyle
                    buffer.BackImage = pCD.BackImage
                    buffer.TextAlign = pCD.TextAlign
                Case "eaformslinklabel"
                    buffer = New ControlProperties.LinkLabelProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    ' Empty text and the literal "To remove" both fall back to the control name,
                    ' so a link labelled "To remove" shows e.g. "lnkHelp" instead.
                    buffer.DisplayText = If(pCD.Text = "" Or pCD.Text = "To remove", pCD.Name, pCD.Text)
                    ' For link labels the old Value field holds the URL and DefaultValue its
                    ' argument.
                    buffer.LinkURL = pCD.Value
                    buffer.URLArgument = pCD.DefaultValue
                    buffer.BorderStyle = pCD.BorderStyle
                    buffer.BackImage = pCD.BackImage
                    buffer.TextAlign = pCD.TextAlign
                Case "eaformsbutton"
                    buffer = New ControlProperties.ButtonProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.TextAlign = pCD.TextAlign
                    buffer.BackImage = pCD.BackImage
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    ' For buttons the old Value field holds the action name, so the same string
                    ' becomes the display text, the value and the action.
                    buffer.DisplayText = pCD.Value
                    buffer.Value = pCD.Value
                    buffer.DefaultValue = pCD.DefaultValue
                    buffer.Action = pCD.Value
                    ' When the action is one of the script actions, DefaultValue is taken to be
                    ' the script body.
                    If ScriptButton(pCD.Value) Then
                        buffer.script = pCD.DefaultValue
                    End If
                    ' The action string decides which navigation fields NextPlace and DefaultValue
                    ' feed; actions not listed here get no navigation fields.
                    Select Case buffer.action
                        Case "Next Package"
                            ' The NextPackage setter resets the package name and GUID, so they are
                            ' set after it.
                            buffer.NextPackage = pCD.NextPlace
                            buffer.NextPackageName = pCD.NextPlace
                            buffer.NextPackageGUID = pCD.DefaultValue
                        Case "Save and Next Package"
                            ' Same fields, and the same order, as the plain "Next Package" action.
                            buffer.NextPackage = pCD.NextPlace
                            buffer.NextPackageName = pCD.NextPlace
                            buffer.NextPackageGUID = pCD.DefaultValue
                        Case "Next Form"
                            ' "Next place" in NextPlace marks it as unset, so the target form
                            ' comes from DefaultValue instead; e.g. NextPlace "Next place" with
                            ' DefaultValue "Form2" gives "Form2", while NextPlace "Form3" gives
                            ' "Form3".
                            buffer.NextFormName = If(pCD.NextPlace = "Next place", pCD.DefaultValue, pCD.NextPlace)
                        Case "Conditional next form"
                            ' This action is also a script action, so DefaultValue may have been
                            ' stored as the script above and used here as the form name.
                            buffer.NextFormName = If(pCD.NextPlace = "Next place", pCD.DefaultValue, pCD.NextPlace)
                        Case "Next Package (relative)"
                            ' Relative navigation targets packages by stereotype: NextPlace gives
                            ' the child stereotype and DefaultValue the parent stereotype.
                            buffer.TargetChildStereotype = pCD.NextPlace
                            buffer.TargetParentStereotype = pCD.DefaultValue
                        Case "Save and Next Package (relative)"
                            buffer.TargetChildStereotype = pCD.NextPlace
                            buffer.TargetParentStereotype = pCD.DefaultValue
                    End Select
                Case "eaformslistview"
                    buffer = New ControlProperties.ListViewProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    buffer.mandatory = pCD.Mandatory
                    buffer.BackImage = pCD.BackImage
                    buffer.saveonchange = pCD.SaveOnChange
                    ' The list kind comes from the old Value field and drives the Select below.
                    buffer.ListViewType = pCD.Value
                    ' Because Case blocks do not fall through, the empty cases set nothing extra;
                    ' only lvOperations and lvSQL take extra data from DefaultValue.
                    Select Case buffer.ListViewType
                        Case "lvActors"
                        Case "lvAttributes"
                        Case "lvElements"
                        Case "lvLinks"
                        Case "lvOperations"
                            buffer.value = pCD.DefaultValue
                        Case "lvPackages"
                        Case "lvPostConditions"
                        Case "lvPreConditions"
                        Case "lvTaggedValues"
                        Case "lvConnTags"
                        Case "lvSQL"
                            ' For SQL list views DefaultValue holds the query text.
                            buffer.SQLQuery = pCD.DefaultValue
                    End Select
                Case "eaformscombobox"
                    buffer = New ControlProperties.ComboBoxProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    buffer.BackImage = pCD.BackImage
                    buffer.ComboListSorted = pCD.ComboListSorted
                    ' The old ComboListSource becomes the new list of values, and Value below
                    ' becomes the data source.
                    buffer.ComboListValues = pCD.ComboListSource
                    buffer.DefaultValue = pCD.DefaultValue
                    buffer.Mandatory = pCD.Mandatory
                    buffer.saveonchange = pCD.SaveOnChange
                    buffer.datasource = pCD.Value
                Case "eaformstextbox"
                    buffer = New ControlProperties.TextBoxProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    buffer.BorderStyle = pCD.BorderStyle
                    buffer.BackImage = pCD.BackImage
                    buffer.TextAlign = pCD.TextAlign
                    ' Text boxes, like rich text boxes, combo boxes and check boxes, take their
                    ' data source from the old Value field.
                    buffer.DataSource = pCD.Value
                    buffer.DefaultValue = pCD.DefaultValue
                    buffer.Mandatory = pCD.Mandatory
                Case "eaformsrichtextbox"
                    buffer = New ControlProperties.RichTextBoxProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    buffer.BorderStyle = pCD.BorderStyle
                    buffer.BackImage = pCD.BackImage
                    buffer.DataSource = pCD.Value
                    buffer.Mandatory = pCD.Mandatory
                Case "eaformsrelatedelement"
                    buffer = New ControlProperties.RelatedElementProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    buffer.Mandatory = pCD.Mandatory
                    ' Related-element controls copy the four element and connector filters
                    ' directly with no conversion.
                    buffer.RelatedElementType = pCD.RelatedElementType
                    buffer.RelatedElementStereotype = pCD.RelatedElementStereotype
                    buffer.RelatedConnectorType = pCD.RelatedConnectorType
                    buffer.RelatedConnectorStereotype = pCD.RelatedConnectorStereotype
                Case "eaformscheckbox"
                    buffer = New ControlProperties.CheckBoxProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    ' Check boxes use Value both as the label text and as the data source, and
                    ' DefaultValue as the initial checked state.
                    buffer.DisplayText = pCD.Value
                    buffer.BackImage = pCD.BackImage
                    buffer.TextAlign = pCD.TextAlign
                    buffer.DefaultState = pCD.DefaultValue
                    buffer.Datasource = pCD.Value
                    buffer.SaveOnChange = pCD.SaveOnChange
                Case "eaformsdatagrid"
                    buffer = New ControlProperties.DataGridViewProperties
                    buffer.FormID = pCD.FormID
                    buffer.ControlID = pCD.ControlID
                    buffer.name = pCD.Name
                    buffer.x = pCD.x
                    buffer.y = pCD.y
                    buffer.width = pCD.width
                    buffer.height = pCD.height
                    buffer.BackColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.BackColor)
                    buffer.ForeColor = util.ColourConversions.convertHexRGBtoSDColor(pCD.ForeColor)
                    buffer.Font = pCD.Font
                    buffer.ToolTip = pCD.ToolTip
                    buffer.enabled = pCD.Enabled
                    buffer.taborder = pCD.TabOrder
                    buffer.anchor = pCD.Anchor
                    buffer.autosize = pCD.Autosize
                    ' The grid definition is mapped in its own Try so that a failure here still
                    ' returns the grid with its common properties, only without a DGDefinition.
                    Try
                        Dim newDG As New ControlProperties.DGDefinition
                        newDG.DGName = pCD.DGDefinition.Name
                        newDG.SortColumn = pCD.DGDefinition.SortColumn
                        ' A fresh target is always assigned, so the grid has an empty target even
                        ' when the old definition has none.
                        newDG.triplets = New ControlProperties.DGTarget
                        ' Only the first triplet is carried over; any further triplets in the old
                        ' definition are not copied.
                        If pCD.DGDefinition.triplets.Count > 0 Then
                            newDG.triplets.ElementType = pCD.DGDefinition.triplets.Item(0).ElementType
                            newDG.triplets.MDG = pCD.DGDefinition.triplets.Item(0).MDG
                            newDG.triplets.Stereotype = pCD.DGDefinition.triplets.Item(0).Stereotype
                            newDG.triplets.MainStereotype = pCD.DGDefinition.triplets.Item(0).MainStereotype
                        Else
                            velvivanLogger.DebugWrite("No triplets for Datagrid " & pCD.Name)
                        End If
                        ' Each old column becomes a new column with the same name, type, combo
                        ' values and default, data field, read-only flag and width, kept in the
                        ' old order.
                        For Each colDef As DGColumn In pCD.DGDefinition.columns
                            Dim newCol As New ControlProperties.DGColumn
                            newCol.ColumnName = colDef.ColumnName
                            newCol.columnType = colDef.columnType
                            newCol.ComboBoxDatavalues = colDef.ComboBoxDatavalues
                            newCol.ComboBoxDefaultValue = colDef.ComboBoxDefaultValue
                            newCol.DataField = colDef.DataField
                            newCol.isReadOnly = colDef.isReadOnly
                            newCol.width = colDef.width
                            newDG.columns.Add(newCol)
                        Next
                        ' Assigned only after every column has been copied, so a failure partway
                        ' leaves the grid with no definition rather than a partial one.
                        buffer.DGDefinition = newDG
                    Catch ex As Exception
                        ' Only a fixed message is logged here, and the exception is not passed on,
                        ' so the outer Catch does not run for grid errors.
                        velvivanLogger.DebugWrite("Error in import DG")
                    End Try
                Case Else
                    ' Unrecognised types are logged and buffer stays Nothing.
                    velvivanLogger.write("Unknown control " & pCD.ControlType)
            End Select

            ' Nothing at this point means the type was "NotSet" or unknown.
            Return buffer
        Catch ex As Exception
            ' Any exception from the common or type-specific mapping ends up here; the full
            ' exception text and the control's name and type are both logged.
            velvivanLogger.reportException(ex.ToString)
            velvivanLogger.DebugWrite("INFORMATION = " & lCaption)
        End Try
        ' Reached only after an exception, so the caller cannot tell a failed conversion apart
        ' from an unknown type except through the log.
        Return Nothing
    End Function

    ''' <summary>
    ''' True only for the exact action names below, which mark buttons whose DefaultValue holds a
    ''' script; any other name, including Nothing or a different capitalisation under the default
    ''' binary comparison, gives False.
    ''' </summary>
    Private Shared Function ScriptButton(ByVal pName As String) As Boolean
        Try
            ' "Conditional next form" is listed with the script actions, so such buttons get both
            ' a script and a next-form name from the same source fields.
            If pName = "Save and run script" Or _
            pName = "Run script and conditionally Save" Or _
            pName = "Run script" Or _
            pName = "Conditional next form" Then Return True
        Catch ex As Exception
            velvivanLogger.reportException(ex.ToString)
        End Try
        Return False
    End Function

End Class
