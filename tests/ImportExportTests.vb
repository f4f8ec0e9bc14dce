Imports System.Xml.Serialization
Imports frmMain = eaFormsFDConvertor.frmMain
Imports I_ControlProperties = eaFormsFDConvertor.I_ControlProperties
Imports FormDefinitions = eaFormsFDConvertor.FormDefinitions
Imports eaFormsFDConvertor.ControlProperties
Imports eaFormsFDConvertor.FormStore

Public Class ImportExportTests

    ''' <summary>
    ''' The path is built from the test assembly's folder, so the data file is found whatever the
    ''' working directory.
    ''' </summary>
    Private Shared ReadOnly DataFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "OldFormDefinitions.xml")

    Private Shared Function Messages(ByVal pMain As frmMain) As List(Of String)
        ' The message window holds strings; Cast throws if any item is another type.
        Return pMain.MessageWindow.Items.Cast(Of String).ToList
    End Function

    Private Shared Function Base64(ByVal pText As String) As String
        ' UTF-8 then Base64 is the form that scripts and serialised controls take in definition
        ' files; Decoded undoes it.
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(pText))
    End Function

    Private Shared Function Decoded(ByVal pBase64 As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(pBase64))
    End Function

    ''' <summary>
    ''' Imports the data file through the window, so FS_FormStore.RTFS holds its forms afterwards.
    ''' </summary>
    Private Shared Function ImportedWindow() As frmMain
        Dim main As frmMain = ConvertorWindowTests.StartMainWindow()
        main.tbImportFilename.Text = DataFile
        main.btImportFile.PerformClick()
        Return main
    End Function

    <Fact>
    Public Sub ImportReadsTheFormsAndConvertsEveryControl()
        Ui.Run(Sub()
                   ' Tracing on makes the logger window exist, and its last trace line is checked
                   ' below.
                   PririLia.velvivanLogger.TracingOn = True
                   Dim main As frmMain = ImportedWindow()
                   ' Skip(1) passes over the window's first message. The third form, Later, is in
                   ' format 1.5 and is refused, so 2 are imported. The 15 controls are
                   ' Requirement's 8 and Use Case's 7, including the Nothing entry checked at the
                   ' end.
                   Assert.Equal({"Starting to import from: " & DataFile,
                                 "Imported Form Definition: Requirement",
                                 "Imported Form Definition: Use Case",
                                 "**** Form Later is in Form Definition Format version 1.5 and has not been imported ****",
                                 "Number of Form Definitions imported = 2",
                                 "Number of controls imported = 15",
                                 "End of import from: " & DataFile}, Messages(main).Skip(1).Take(7))
                   Dim trace As ListBox = CType(Application.OpenForms("velvivanLogger"), PririLia.velvivanLogger).LBTrace
                   ' EndsWith leaves room for whatever the trace line puts before the message.
                   Assert.EndsWith("Loaded 2 Form definitions", CStr(trace.Items(trace.Items.Count - 1)))
                   ' A fresh settings instance shows the import name was saved, not only kept in
                   ' memory.
                   Assert.Equal(DataFile, New eaFormsFDConvertor.My.MySettings().ImportFileName)

                   Dim requirement As FormDefinitions.FormDefinition = FS_FormStore.RTFS.FDs(0)
                   ' "non, functional" is one stereotype whose comma survives, read back from a
                   ' quoted CSV value.
                   Assert.Equal({"functional", "non, functional"}, requirement.Stereotypes.Cast(Of String))
                   Assert.Equal("Dim started" & vbCrLf & "started = True", requirement.PreLoadScript)
                   Assert.True(requirement.Font.Bold)
                   Assert.Equal(9.0!, requirement.Font.SizeInPoints)
                   ' Alpha is 255 whatever the file holds; the export writes this colour back as
                   ' FFFFF0.
                   Assert.Equal(Color.FromArgb(255, 255, 255, 240), requirement.BackColor)
                   Assert.Equal({10, 20, 640, 480}, {requirement.x, requirement.y, requirement.width, requirement.Height})
                   Dim controls As List(Of I_ControlProperties) = requirement.Controls
                   Assert.Equal({"Title", "Help", "Check", "Details", "Query", "Priority", "Summary", "Notes"}, controls.Select(Function(c) c.name))

                   Dim title As LabelProperties = CType(controls(0), LabelProperties)
                   ' Border style and alignment come back as the text names of their values, such
                   ' as FixedSingle.
                   Assert.Equal({"Requirement details", "FixedSingle", "MiddleLeft", "Tip of Title"}, {title.DisplayText, title.BorderStyle, title.TextAlign, title.ToolTip})
                   Assert.Equal({10, 30, 100, 20, 1}, {title.x, title.y, title.width, title.height, title.tabOrder})
                   Assert.Equal(Color.FromArgb(255, 245, 245, 245), title.BackColor)
                   Assert.Equal(Color.FromArgb(255, 0, 0, 128), title.ForeColor)
                   Dim help As LinkLabelProperties = CType(controls(1), LinkLabelProperties)
                   ' A link label keeps its URL and its argument apart.
                   Assert.Equal({"Help", "http://localhost/help", "page=1"}, {help.DisplayText, help.LinkURL, help.URLArgument})
                   Dim check As ButtonProperties = CType(controls(2), ButtonProperties)
                   ' A script button keeps its action text and its script, with the inner quotes
                   ' intact.
                   Assert.Equal({"Run script", "MsgBox ""Checked"""}, {check.Action, check.Script})
                   Assert.Equal("Detail form", CType(controls(3), ButtonProperties).NextFormName)
                   Dim query As ListViewProperties = CType(controls(4), ListViewProperties)
                   ' A SQL list view keeps its query and leaves Value empty.
                   Assert.Equal({"lvSQL", "SELECT Name FROM t_object", ""}, {query.ListViewType, query.SQLQuery, query.Value})
                   Assert.True(query.Mandatory And query.SaveOnChange)
                   Dim priority As ComboBoxProperties = CType(controls(5), ComboBoxProperties)
                   ' ComboListValues keeps the comma list as one string.
                   Assert.Equal({"TV.Priority", "Low,Medium,High", "Medium"}, {priority.Datasource, priority.ComboListValues, priority.DefaultValue})
                   Dim summary As TextBoxProperties = CType(controls(6), TextBoxProperties)
                   Assert.Equal({"Name", "New requirement", "Left"}, {summary.Datasource, summary.DefaultValue, summary.TextAlign})
                   Assert.Equal("Notes", CType(controls(7), RichTextBoxProperties).Datasource)

                   Dim useCase As FormDefinitions.FormDefinition = FS_FormStore.RTFS.FDs(1)
                   Assert.Equal("Dim loaded", useCase.PreLoadScript)
                   controls = useCase.Controls
                   Assert.Equal({"Actor", "person", "Association", "owns"}, {CType(controls(0), RelatedElementProperties).RelatedElementType, CType(controls(0), RelatedElementProperties).RelatedElementStereotype, CType(controls(0), RelatedElementProperties).RelatedConnectorType, CType(controls(0), RelatedElementProperties).RelatedConnectorStereotype})
                   Assert.True(CType(controls(1), CheckBoxProperties).DefaultState)
                   Dim grid As DGDefinition = CType(controls(2), DataGridViewProperties).DGDefinition
                   Assert.Equal({"Risks", "Risk"}, {grid.DGName, grid.SortColumn})
                   ' MainStereotype is expected as the MDG and the stereotype joined by a double
                   ' colon.
                   Assert.Equal({"RiskMDG", "Class", "risk", "RiskMDG::risk"}, {grid.triplets.MDG, grid.triplets.ElementType, grid.triplets.Stereotype, grid.triplets.MainStereotype})
                   Assert.Equal({"Risk", "Level"}, grid.columns.Select(Function(c) c.ColumnName))
                   Assert.Equal({"A:Level", "ComboBox", "Low,High", "Low"}, {grid.columns(1).DataField, grid.columns(1).columnType, grid.columns(1).ComboBoxDatavalues, grid.columns(1).ComboBoxDefaultValue})
                   ' Widths are unsigned, hence the UI suffix.
                   Assert.Equal({120UI, 80UI}, grid.columns.Select(Function(c) c.width))
                   Assert.Equal({True, False}, grid.columns.Select(Function(c) c.isReadOnly))
                   Dim parent As ButtonProperties = CType(controls(3), ButtonProperties)
                   Assert.Equal({"Next Package", "{PKG-GUID}"}, {parent.Action, parent.NextPackageGUID})
                   Dim sibling As ButtonProperties = CType(controls(4), ButtonProperties)
                   Assert.Equal({"child stereotype", "parent stereotype"}, {sibling.TargetChildStereotype, sibling.TargetParentStereotype})
                   Assert.Equal("Operations of the class", CType(controls(5), ListViewProperties).Value)
                   ' The seventh Use Case entry is Nothing. It counts among the 15 imported, but
                   ' the export counts 14 controls and writes 14 elements.
                   Assert.Null(controls(6))
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ImportWithAMissingFileOrAnEmptyBoxAsksForTheFile()
        Ui.Run(Sub()
                   Dim main As frmMain = ConvertorWindowTests.StartMainWindow()
                   ' Both a name that does not exist and an empty box must lead to the Open
                   ' dialog, which is answered with the data file.
                   For Each given As String In {Ui.TempPath("missing.xml"), ""}
                       ' The store is emptied on each pass so the count of 2 comes from this pass
                       ' alone.
                       FS_FormStore.RTFS.clear()
                       main.tbImportFilename.Text = given
                       Ui.ChooseFile("Open", DataFile)
                       main.btImportFile.PerformClick()
                       Assert.Equal(2, FS_FormStore.RTFS.FDs.Count)
                       ' "End of import" is expected as the next to last message after each pass.
                       Assert.Equal("End of import from: " & DataFile, Messages(main)(Messages(main).Count - 2))
                   Next
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ScriptsAreDecodedAsTheirPrefixSays()
        Ui.Run(Sub()
                   Dim definitions As String = Ui.TempPath("scripts.xml")
                   ' Each button tests one encoding of cDefault. A dt=bin:base64; prefix is
                   ' decoded, dt=text:none; keeps the text after the prefix, and a bare value on a
                   ' script action is decoded as Base64. A Next Form button keeps its value
                   ' undecoded as the form name, and the text-prefixed fPLScript yields an empty
                   ' preload script.
                   IO.File.WriteAllText(definitions,
                       "<eaFormProfiles><F fName=""Scripts"" fPLScript=""dt=text:none;ignored""><C>" &
                       "<B cType=""eaformsbutton"" cName=""Prefixed"" cValue=""Save and run script"" cDefault=""dt=bin:base64;" & Base64("prefixed script") & """/>" &
                       "<B cType=""eaformsbutton"" cName=""Text"" cValue=""Run script"" cDefault=""dt=text:none;plain script""/>" &
                       "<B cType=""eaformsbutton"" cName=""Bare"" cValue=""Run script and conditionally Save"" cDefault=""" & Base64("bare script") & """/>" &
                       "<B cType=""eaformsbutton"" cName=""Form"" cValue=""Next Form"" cDefault=""" & Base64("not a script") & """/>" &
                       "</C></F></eaFormProfiles>")
                   ' A store is built directly, with no window, so LoadFDs is tested on its own.
                   FS_FormStore.RTFS = New FS_FormStore
                   FS_FormStore.RTFS.LoadFDs(definitions)
                   Dim scripts As FormDefinitions.FormDefinition = FS_FormStore.RTFS.FDs.Single
                   Assert.Equal("", scripts.PreLoadScript)
                   Dim buttons As List(Of ButtonProperties) = scripts.Controls.Cast(Of ButtonProperties).ToList
                   Assert.Equal({"prefixed script", "plain script", "bare script"}, buttons.Take(3).Select(Function(b) b.Script))
                   Assert.Equal(Base64("not a script"), buttons(3).NextFormName)
               End Sub)
    End Sub

    <Fact>
    Public Sub AFileThatDoesNotParseFailsTheImportAndKeepsTheStore()
        Ui.Run(Sub()
                   Dim broken As String = Ui.TempPath("broken.xml")
                   IO.File.WriteAllText(broken, "<eaFormProfiles><F fName=""Broken"">")
                   FS_FormStore.RTFS = New FS_FormStore
                   ' The good file is loaded first so the assert can show that the failed load
                   ' left its 2 forms in place.
                   FS_FormStore.RTFS.LoadFDs(DataFile)
                   ' A file cut off after an opening tag does not parse, and LoadFDs answers with
                   ' an empty string.
                   Assert.Equal("", FS_FormStore.RTFS.LoadFDs(broken))
                   Assert.Equal(2, FS_FormStore.RTFS.FDs.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub VersionsAndFontsReadTheSameUnderACommaDecimalCulture()
        Ui.Run(Sub()
                   ' The font text is written under the current culture before switching. Reading
                   ' it under de-DE, where the comma is the decimal separator, must still give 9.5
                   ' points.
                   Dim written As String = CD.FromFont(New Font("Arial", 9.5!))
                   Dim kept As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                   Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                   Try
                       FS_FormStore.RTFS = New FS_FormStore
                       FS_FormStore.RTFS.LoadFDs(DataFile)
                       ' Both forms must still import under de-DE, so the format versions are read
                       ' without regard to the comma culture.
                       Assert.Equal({"Requirement", "Use Case"}, FS_FormStore.RTFS.FDs.Select(Function(f) f.Name))
                       Assert.Equal(9.5!, CD.ToFont(written).SizeInPoints)
                   Finally
                       ' The culture is restored in Finally so a failing assert does not leave
                       ' later tests in de-DE.
                       Threading.Thread.CurrentThread.CurrentCulture = kept
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub SemicolonFontStringsGiveTheirSizeStylesAndCharset()
        ' fontsz is in tenths of a point, so 90 gives 9.0. bold=1 and italic=1 set both styles,
        ' and charset=2 becomes GdiCharSet 2.
        Dim font As Font = eaFormsFDConvertor.util.FontConversions.convertFontInString2SDFontUK("font=Arial;fontsz=90;bold=1;italic=1;ul=0;charset=2;pitch=0;")
        Assert.Equal(9.0!, font.SizeInPoints)
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, font.Style)
        Assert.Equal(CByte(2), font.GdiCharSet)
        Assert.False(font.GdiVerticalFont)
        ' A bare bold key with no value still sets Bold.
        Assert.True(eaFormsFDConvertor.util.FontConversions.convertFontInString2SDFontUK("font=Arial;fontsz=100;bold").Bold)
    End Sub

    <Fact>
    Public Sub CopiesOfControlsKeepEverySetting()
        ' Each copy is made from an instance built with object initialisers, so every value that
        ' was set must come across.
        Dim check As New CheckBoxProperties(New CheckBoxProperties With {.DisplayText = "Agreed", .TextAlign = "TopLeft", .SaveOnChange = True})
        Assert.Equal({"Agreed", "TopLeft"}, {check.DisplayText, check.TextAlign})
        Assert.True(check.SaveOnChange)
        Assert.Equal("Visit", New LinkLabelProperties(New LinkLabelProperties With {.DisplayText = "Visit"}).DisplayText)
        Dim button As New ButtonProperties(New ButtonProperties With {.Script = "MsgBox 1", .DisplayText = "Go", .TextAlign = "TopRight"})
        Assert.Equal({"MsgBox 1", "Go", "TopRight"}, {button.Script, button.DisplayText, button.TextAlign})
        Assert.Equal("None", New TextBoxProperties(New TextBoxProperties With {.BorderStyle = "None"}).BorderStyle)
        Assert.Equal("None", New RichTextBoxProperties(New RichTextBoxProperties With {.BorderStyle = "None"}).BorderStyle)
        ' A control built from a type, a name and four numbers starts with a FixedSingle border.
        Assert.Equal("FixedSingle", New TextBoxProperties(eaFormsFDConvertor.velvivanObject.velvivanObjectType.Element, "Summary", 1, 2, 3, 4).BorderStyle)
    End Sub

    <Fact>
    Public Sub TheGridBinderRefusesATypeThatIsNotATriplet()
        Ui.Run(Sub()
                   Dim stream As New IO.MemoryStream
                   ' An ArrayList holding a Version is binary-serialised and placed where the
                   ' grid's triplets are read, so the binder meets a type it does not allow.
                   Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(stream, New ArrayList From {New Version(1, 0)})
                   Dim grid As New eaFormsFDConvertor.DGDefinition
                   ' The count is reset so that exactly one exception report from DeSerialise can
                   ' be counted.
                   PririLia.velvivanLogger.ExceptionCount = 0
                   ' DeSerialise takes Base64 of an XML string holding the name, the triplets as
                   ' Base64 binary, and the rows.
                   grid.DeSerialise(Base64("<DGDefinitionAsStrings><Name>Refused</Name><triplets>" & Convert.ToBase64String(stream.ToArray) & "</triplets><rows></rows></DGDefinitionAsStrings>"))
                   ' The name is still read, but the triplets stay Nothing and no columns are
                   ' made, with one exception reported.
                   Assert.Equal("Refused", grid.Name)
                   Assert.Null(grid.triplets)
                   Assert.Empty(grid.columns)
                   Assert.Equal(1, PririLia.velvivanLogger.ExceptionCount)
               End Sub)
    End Sub

    <Fact>
    Public Sub HexColoursKeepOrDropTheirAlpha()
        ' Eight digits keep alpha 0x80, which is 128; six digits get FF in front, so F5F5F5 is
        ' opaque.
        Assert.Equal(Color.FromArgb(128, 255, 0, 0), eaFormsFDConvertor.util.ColourConversions.convertHexARGBtoSDColor("80FF0000"))
        Assert.Equal(Color.FromArgb(255, 245, 245, 245), eaFormsFDConvertor.util.ColourConversions.convertHexARGBtoSDColor("F5F5F5"))
        ' The RGB reader sets alpha to 255 even when the string carries 80.
        Assert.Equal(Color.FromArgb(255, 255, 0, 0), eaFormsFDConvertor.util.ColourConversions.convertHexRGBtoSDColor("80FF0000"))
        ' Writing drops alpha, so an alpha-128 red comes out as FF0000.
        Assert.Equal("FF0000", eaFormsFDConvertor.util.ColourConversions.convertSDColorToRGBHEXString(Color.FromArgb(128, 255, 0, 0)))
    End Sub

    <Fact>
    Public Sub ExportWritesEveryFormInTheNewFormat()
        Ui.Run(Sub()
                   Dim main As frmMain = ImportedWindow()
                   Dim exported As String = Ui.TempPath("New format.xml")
                   main.tbExportFilename.Text = exported
                   ' The messages are cleared so that Skip(1) passes over the first message of the
                   ' export rather than one left from the import.
                   main.MessageWindow.Items.Clear()
                   main.btExportFile.PerformClick()
                   ' The export counts 14 controls against the 15 on import, because the Nothing
                   ' entry is not written.
                   Assert.Equal({"Starting to export from: " & exported,
                                 "Exported Form Definition: Requirement",
                                 "Exported Form Definition: Use Case",
                                 "Number of Form Definitions export = 2",
                                 "Number of controls exported = 14",
                                 "End of export from: " & exported}, Messages(main).Skip(1).Take(6))
                   Assert.Equal(exported, New eaFormsFDConvertor.My.MySettings().ExportFileName)

                   Dim root As XElement = XDocument.Load(exported).Root
                   Assert.Equal("eaFormProfiles", root.Name.LocalName)
                   ' Element names join a prefix and the form name without spaces, so Use Case
                   ' becomes FORM_FOR_UseCase.
                   Assert.Equal({"FORM_FOR_Requirement", "FORM_FOR_UseCase"}, root.Elements.Select(Function(f) f.Name.LocalName))
                   Assert.Equal({"1.5", "1.5"}, root.Elements.Select(Function(f) f.Attribute("fVersion").Value))
                   Assert.Equal({"Requirement", "Use Case"}, root.Elements.Select(Function(f) f.Attribute("fName").Value))
                   ' The stereotype holding a comma is written in quotes, as
                   ' CSVArrayListConversion does.
                   Assert.Equal("functional,""non, functional""", root.Elements.First.Attribute("fStereoTypes").Value)
                   Assert.Equal("FFFFF0", root.Elements.First.Attribute("fBackColor").Value)
                   ' Style 1 is FontStyle.Bold, the bold font read on import.
                   Assert.Equal("1", root.Elements.First.Attribute("fFontStyle").Value)
                   ' Requirement's exported script starts with VBScript and a blank line before
                   ' its own text; Use Case's script is written alone.
                   Assert.Equal("dt=bin:base64;" & Base64("VBScript" & vbCrLf & vbCrLf & "Dim started" & vbCrLf & "started = True"), root.Elements.First.Attribute("fPLScript").Value)
                   Assert.Equal("dt=bin:base64;" & Base64("Dim loaded"), root.Elements.Last.Attribute("fPLScript").Value)
                   Assert.Equal({"CONTROLS_FOR_Requirement", "CONTROLS_FOR_UseCase"}, root.Elements.Select(Function(f) f.Elements.Single.Name.LocalName))

                   Dim written As List(Of XElement) = root.Elements.SelectMany(Function(f) f.Elements.Single.Elements).ToList
                   Assert.Equal({"Label_Title", "LinkLabel_Help", "Button_Check", "Button_Details", "ListView_Query", "ComboBox_Priority", "TextBox_Summary", "RichTextBox_Notes",
                                 "RelatedElement_Owner", "CheckBox_Approved", "DataGridView_RiskGrid", "Button_Parent", "Button_Sibling", "ListView_Methods"}, written.Select(Function(c) c.Name.LocalName))
                   Dim controls As New List(Of CD)
                   For Each control As XElement In written
                       Dim typed As String = control.Attribute("cType").Value
                       ' cType holds the class name in brackets followed by Base64 of the
                       ' serialised control. For a value starting [Label], typeName is Label and
                       ' the payload starts after typeName.Length + 2 characters.
                       Dim typeName As String = typed.Substring(1, typed.IndexOf("]") - 1)
                       ' The bracketed type must match the element name's prefix before its
                       ' underscore.
                       Assert.StartsWith("[" & control.Name.LocalName.Split("_"c)(0) & "]", typed)
                       ' The Properties class is found by name in the converter's assembly. The
                       ' grid classes are passed as extra types so that DataGridView controls can
                       ' be read back.
                       Dim serializer As New XmlSerializer(GetType(CD).Assembly.GetType("eaFormsFDConvertor.ControlProperties." & typeName & "Properties"), {GetType(DGDefinition), GetType(DGTarget), GetType(DGColumn)})
                       controls.Add(CType(serializer.Deserialize(New IO.StringReader(Decoded(typed.Substring(typeName.Length + 2)))), CD))
                   Next

                   Dim title As LabelProperties = CType(controls(0), LabelProperties)
                   Assert.Equal({"Title", "Requirement details", "Tip of Title"}, {title.name, title.DisplayText, title.ToolTip})
                   Assert.Equal({10, 30, 1}, {title.x, title.y, title.tabOrder})
                   Assert.Equal(Color.FromArgb(255, 245, 245, 245), title.BackColor)
                   ' The font survives the round trip at 9 points.
                   Assert.Equal(9.0!, title.Font.SizeInPoints)
                   Assert.Equal("MsgBox ""Checked""", CType(controls(2), ButtonProperties).Script)
                   Assert.Equal("SELECT Name FROM t_object", CType(controls(4), ListViewProperties).SQLQuery)
                   ' Index 9 is the Use Case check box, because the Nothing entry was not written
                   ' and the indices follow the element list above.
                   Assert.True(CType(controls(9), CheckBoxProperties).DefaultState)
                   Dim grid As DGDefinition = CType(controls(10), DataGridViewProperties).DGDefinition
                   Assert.Equal({"Risks", "RiskMDG"}, {grid.DGName, grid.triplets.MDG})
                   Assert.Equal({"Risk", "Level"}, grid.columns.Select(Function(c) c.ColumnName))
                   ' Width is compared as text because it is unsigned.
                   Assert.Equal({"Low,High", "80"}, {grid.columns(1).ComboBoxDatavalues, grid.columns(1).width.ToString})
                   Assert.Equal("{PKG-GUID}", CType(controls(11), ButtonProperties).NextPackageGUID)
                   Assert.Equal("child stereotype", CType(controls(12), ButtonProperties).TargetChildStereotype)
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportMergesTheDefaultScriptIntoAnEmptyPreLoadScript()
        Ui.Run(Sub()
                   Dim definitions As String = Ui.TempPath("default script.xml")
                   ' fDscript is True and fPLScript is empty, so the export must write only the
                   ' default header.
                   IO.File.WriteAllText(definitions, "<eaFormProfiles><F fName=""Plain"" fDscript=""True"" fPLScript=""""><C/></F></eaFormProfiles>")
                   FS_FormStore.RTFS = New FS_FormStore
                   FS_FormStore.RTFS.LoadFDs(definitions)
                   Dim exported As String = Ui.TempPath("exported.xml")
                   FS_FormStore.RTFS.SaveFormStore(exported, "", False, False)
                   ' The header is VBScript followed by two line breaks, Base64-encoded after the
                   ' dt=bin:base64; prefix.
                   Assert.Equal("dt=bin:base64;" & Base64("VBScript" & vbCrLf & vbCrLf), XDocument.Load(exported).Root.Elements.Single.Attribute("fPLScript").Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportKeepsAnExistingFileAsABackup()
        Ui.Run(Sub()
                   Dim main As frmMain = ImportedWindow()
                   Dim exported As String = Ui.TempPath("Forms.xml")
                   ' The existing content lets the assert prove that the backup holds the earlier
                   ' file and not the new export.
                   IO.File.WriteAllText(exported, "the earlier export")
                   main.tbExportFilename.Text = exported
                   main.btExportFile.PerformClick()
                   ' Single asserts that there is exactly one .bak file in the folder.
                   Dim backup As String = IO.Directory.GetFiles(IO.Path.GetDirectoryName(exported), "*.bak").Single
                   ' The backup name is the base name, then the extension in capitals, then two
                   ' groups of eight digits joined by an underscore.
                   Assert.Matches("^Forms XML \d{8}_\d{8}\.bak$", IO.Path.GetFileName(backup))
                   Assert.Equal("the earlier export", IO.File.ReadAllText(backup))
                   ' The new export begins with an XML declaration.
                   Assert.StartsWith("<?xml", IO.File.ReadAllText(exported))
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportWritesNothingWithoutDefinitions()
        Ui.Run(Sub()
                   Dim main As frmMain = ConvertorWindowTests.StartMainWindow()
                   Dim exported As String = Ui.TempPath("Nothing.xml")
                   main.tbExportFilename.Text = exported
                   ' Export is tried with the window's store and again with no store at all;
                   ' neither may write the file or a message.
                   main.btExportFile.PerformClick()
                   FS_FormStore.RTFS = Nothing
                   main.btExportFile.PerformClick()
                   Assert.False(IO.File.Exists(exported))
                   Assert.Empty(main.MessageWindow.Items)
                   main.Close()
               End Sub)
    End Sub

End Class
