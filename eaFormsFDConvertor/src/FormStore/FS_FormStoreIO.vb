' Reads and writes the form store as an XML file through an MSXML DOM document. LoadFDs and
' ImportFDs choose a file, read it whole, and pass the text to ConvertXMLStringtoArrayOfFDs. That
' method builds FormDefinition objects from each form element's attributes and converts each
' control to the new property classes. The result then replaces or extends _FS_Forms.
' SaveFormStore and saveFDsToFile go the other way: convertArrayOfFDs2XMLString writes form
' settings as attributes and each control as base64 XmlSerializer output, and the file is written
' only after the logger's error counts are checked.
Imports System.xml.serialization
Imports eaFormsFDConvertor.util
Imports eaFormsFDConvertor.FormDefinitions
Imports PririLia.velvivanLogger
Imports eaFormsFDConvertor.support
Imports eaFormsFDConvertor.velvivanObject
Imports eaFormsFDConvertor.FormDefinitions.FormDefinition
Imports eaFormsFDConvertor.ControlProperties
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Xml

Namespace FormStore


    Partial Public Class FS_FormStore

        ''' <summary>
        ''' Signature for progress lines, such as each imported or exported form name and the final
        ''' counts. The text is informational only; nothing in this class reads it back.
        ''' </summary>
        Public Delegate Sub WriteMessageEventHandler(ByVal pMessage As String)
        ''' <summary>
        ''' Shared, so a handler attached once receives the messages raised by load and save on any
        ''' instance, including RTFS.
        ''' </summary>
        Shared Event WriteMessage As WriteMessageEventHandler

        ''' <summary>
        ''' Attribute names for form-level settings. Load and save must use the same strings,
        ''' because the loader matches each attribute by exact name in a Select Case and logs any
        ''' attribute it does not recognise. Renaming a constant means files using the old name lose
        ''' that setting on load.
        ''' </summary>
        Private Const cFormType As String = "FormType"
        ''' <summary>
        ''' Read on load but discarded, and never written on save.
        ''' </summary>
        Private Const cFormVK As String = "VK"
        ''' <summary>
        ''' On load, both this name and cFormVersion set FDVersion. Whichever of the two appears
        ''' later in the element's attribute order wins.
        ''' </summary>
        Private Const cFDVersion As String = "FDVersion"
        Private Const cFormName As String = "fName"
        Private Const cFormMDG As String = "fMDG"
        Private Const cFormElementType As String = "fElementType"
        Private Const cFormStereoTypes As String = "fStereoTypes"
        Private Const cFormMDGStereotype As String = "fMDGStereotype"
        Private Const cFormAncestorStereotype As String = "fAncestor"
        Private Const cFormActiveStatus As String = "fActiveStatus"
        Private Const cFormReadOnly As String = "fReadOnly"
        ''' <summary>
        ''' Form and diagram GUIDs are accepted on load but ignored, and save writes neither.
        ''' </summary>
        Private Const cFormGUID As String = "fGUID"
        Private Const cFormDiagramGUID As String = "fDGUID"
        Private Const cFormText As String = "fText"
        Private Const cFormWidth As String = "fWidth"
        Private Const cFormHeight As String = "fHeight"
        Private Const cFormX As String = "fX"
        Private Const cFormY As String = "fY"
        Private Const cFormFont As String = "fFont"
        Private Const cFormFontStyle As String = "fFontStyle"
        Private Const cFormBackColor As String = "fBackColor"
        Private Const cFormForeColor As String = "fForeColor"
        Private Const cFormModified As String = "fModified"
        Private Const cFormBackImage As String = "fBackImage"
        Private Const cFormUseMetaType As String = "fUseMetaType"
        Private Const cFormVersion As String = "fVersion"
        Private Const cFormAuthor As String = "fAuthor"
        Private Const cFormNotes As String = "fNotes"
        ''' <summary>
        ''' The pre-load script value carries a cdtBin or cdtText prefix. The loader also accepts an
        ''' unprefixed value, which it treats as plain base64.
        ''' </summary>
        Private Const cPreLoadScript As String = "fPLScript"
        Private Const cFormIncludeDefaultScript As String = "fDscript"
        ''' <summary>
        ''' Grouped with the form names, but only the control attribute loop matches it.
        ''' </summary>
        Private Const cControlToolTip As String = "cTip"


        Private Const cFormControls As String = "fControls"

        ''' <summary>
        ''' Control attribute names read by the loader. Save writes only cType for each control,
        ''' holding the whole serialized control. The other names are therefore only read from files
        ''' whose control elements carry them as separate attributes.
        ''' </summary>
        Private Const cControlType As String = "cType"
        Private Const cControlName As String = "cName"
        Private Const cControlGUID As String = "cGUID"
        ''' <summary>
        ''' Both GUID names are matched on load only so they do not reach the unknown-attribute
        ''' report; their values are dropped.
        ''' </summary>
        Private Const cControlFormGUID As String = "cFormGUID"
        Private Const cControlDiagramGUID As String = "cDiagramGUID"
        Private Const cControlText As String = "cText"
        Private Const cControlXLocation As String = "cx"
        Private Const cControlyLocation As String = "cy"
        Private Const cControlWidth As String = "cWidth"
        Private Const cControlHeight As String = "cHeight"
        Private Const cControlTabOrder As String = "cOrder"
        Private Const cControlEnabled As String = "cEnabled"
        Private Const cControlBackColor As String = "cBackColor"
        Private Const cControlBackImage As String = "cBackIcon"
        Private Const cControlForeColor As String = "cForeColor"
        Private Const cControlAnchor As String = "cAnchor"
        Private Const cControlAutosize As String = "cAutosize"
        Private Const cControlValue As String = "cValue"
        Private Const cControlDefaultValue As String = "cDefault"
        Private Const cControlNextPlace As String = "cNextPlace"
        Private Const cControlBorderStyle As String = "cBorderStyle"
        Private Const cControlFont As String = "cFont"
        Private Const cControlTextAlign As String = "cTextAlign"
        Private Const cControlAllowDrop As String = "cAllowDrop"
        Private Const cControlReadOnly As String = "cReadOnly"
        Private Const cControlMandatory As String = "cMandatory"
        Private Const cControlREName As String = "cREName"
        Private Const cControlRET As String = "cRET"
        Private Const cControlREST As String = "cREST"
        Private Const cControlRCT As String = "cRCT"
        Private Const cControlRCST As String = "cRCST"
        ''' <summary>
        ''' Combo and data grid names, read from control elements like the other control attributes.
        ''' </summary>
        Private Const cComboListSource As String = "ComboListSource"
        Private Const cComboListStyle As String = "ComboListStyle"
        Private Const cComboListSorted As String = "ComboListSorted"
        Private Const cDataGridDefinition As String = "DataGridDefinition"
        ''' <summary>
        ''' Read into SaveOnChange, with the same implicit string conversion as the other control
        ''' attributes.
        ''' </summary>
        Private Const cSaveOnChange As String = "cSOC"
        Private Const cControlIncludeDefaultScript As String = "cDscript"

        'the encoding indicators for custom types for xml save
        'this is <![CDATA[__________________]]
        'the dt flag for binary data is dt=bin:base64;
        'the colon is a "real" colon, not the carret indicator.  this allows the flat save of the applic textfile
        Private Const cdtBin As String = "dt=bin:base64;"
        ''' <summary>
        ''' The character count of cdtBin ("dt=bin:base64;" is 14 characters). Strings.Left compares
        ''' that many characters and Strings.Right strips them before base64 decoding, so this must
        ''' change whenever the prefix does.
        ''' </summary>
        Private Const lcdtBin As Integer = 14
        Private Const cdtText As String = "dt=text:none;"
        ''' <summary>
        ''' The character count of cdtText ("dt=text:none;" is 13 characters), used the same way as
        ''' lcdtBin. A mismatch would leave prefix characters in decoded values.
        ''' </summary>
        Private Const lcdtText As Integer = 13


        ''' <summary>
        ''' Per-form control counter used during load. It is reset at each form element, so controls
        ''' are numbered 1, 2, 3 and so on within each form.
        ''' </summary>
        Private controlID As Integer = 0

        ''' <summary>
        ''' Reassigned for every control during save to a serializer for that control's concrete
        ''' property class. The field is shared across the whole save loop rather than kept per
        ''' control.
        ''' </summary>
        Private xml_serializer As XmlSerializer
        Private string_writer As System.IO.StringWriter

        ''' <summary>
        ''' Public entry point for loading. Any exception escaping ImportFDs is logged and turned
        ''' into an empty result, so callers get either the path that was loaded or a non-path
        ''' string.
        ''' </summary>
        Public Function LoadFDs(ByVal pFilename As String, Optional ByVal pPrompt As Boolean = False, Optional ByVal pTitle As String = "", Optional ByVal pLoadForms As Boolean = True) As String
            Try
                Return ImportFDs(pFilename, pPrompt, pTitle, pLoadForms)
            Catch ex As Exception
                reportException("Load FDs Exception ", ex.ToString)
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Returns the path actually read when it succeeds. It returns "" when the file is missing,
        ''' the read fails, or parsing fails. lastFilenameused is cleared first, so it holds a name
        ''' only once a file has been found.
        ''' </summary>
        Friend Function ImportFDs(ByVal pFilename As String, Optional ByVal pPrompt As Boolean = False, Optional ByVal pTitle As String = "", Optional ByVal pLoadForms As Boolean = True) As String
            lastFilenameused = ""
            Try
                Dim fileContent As String
                Dim importFilename As String = pFilename
                ' Or evaluates both sides, so the file dialog opens when the named file is missing
                ' or when pPrompt forces it. For example, pFilename = "" with pPrompt False still
                ' prompts.
                If Not FileFunctions.checkFileExist(pFilename) Or pPrompt Then
                    importFilename = FileFunctions.getImportFilename(pFilename, "", "XML")
                End If
                fileContent = ""
                Try
                    ' Checked again because importFilename may now be the dialog's answer rather
                    ' than pFilename.
                    If System.IO.File.Exists(importFilename) Then
                        lastFilenameused = importFilename
                        Dim reader As System.IO.StreamReader
                        Try
                            reader = New System.IO.StreamReader(importFilename)
                        Catch notFoundEx As System.IO.FileNotFoundException
                            reportException("LoadFDFile file (" & importFilename & ") not found exception", notFoundEx.ToString)
                            ' CStr(False) gives the text "False", not "", so this path is the only
                            ' one that returns non-empty text without loading anything.
                            Return CStr(False)
                        Catch readEx As Exception
                            reportException("LoadFDFile file (" & importFilename & ") exception", readEx.ToString)
                            Return CStr(False)
                        End Try
                        ' The whole file is read into memory; the parser works on the string, not
                        ' on the stream.
                        fileContent = reader.ReadToEnd
                        reader.Close()
                    Else
                        write("Definition load - File does not exist, filename = " & importFilename, VELVIVANLogLevel.Information, "")
                        Return ""
                    End If
                Catch notFoundEx As System.IO.FileNotFoundException
                    write("autoload File not found - so ignoring", VELVIVANLogLevel.Information, "")
                    Return ""
                Catch openEx As Exception
                    reportException("Open auto load file exception", openEx.ToString)
                    Return ""
                End Try

                ' With pLoadForms True the loaded list replaces the store. With False, each loaded
                ' form is appended to what is already there.
                If pLoadForms Then
                    Dim loadedFDs As List(Of FormDefinition) = ConvertXMLStringtoArrayOfFDs(fileContent)
                    ' A parse failure returns Nothing, which keeps the store and fails the load.
                    If loadedFDs Is Nothing Then Return ""
                    ' The list object itself is swapped. A list obtained earlier from FDs() still
                    ' refers to the old forms, so callers must fetch FDs() again after loading.
                    _FS_Forms = loadedFDs
                Else
                    ' Appended forms keep the new session IDs assigned during parsing, so they
                    ' cannot clash with forms already in the store.
                    For Each loadedFD As FormDefinition In ConvertXMLStringtoArrayOfFDs(fileContent)
                        _FS_Forms.Add(loadedFD)
                    Next
                End If
                ' The caller learns which file was used, which matters when the dialog replaced
                ' the requested name.
                Return importFilename
            Catch ex As Exception
                reportException("LoadFDFile exception", ex.ToString)
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Saves every form in the store to XML, optionally asking for a file name first, and
        ''' returns the path written or "". pSaveIfTrueorExportIfFalse is passed through to choose
        ''' between a design save and a runtime export, which differ only in how pre-load scripts
        ''' are written.
        ''' </summary>
        Public Function SaveFormStore(ByVal pFilename As String, ByVal pTitle As String, ByVal pSaveIfTrueorExportIfFalse As Boolean, ByVal pSaveAsPrompt As Boolean) As String
            Try
                Dim saveFilename As String = pFilename
                Dim fileExtension As String = System.IO.Path.GetExtension(saveFilename)
                If pTitle = "" Then
                    pTitle = "save form store"
                End If
                ' An empty store writes nothing, so an existing file is never overwritten with an
                ' empty profile.
                If _FS_Forms.Count < 1 Then
                    write("No form definitions to save", VELVIVANLogLevel.Information, "")
                    Return ""
                End If
                ' Without the prompt, pFilename is used as given. If it is empty, saveFDsToFile
                ' asks for a name itself.
                If pSaveAsPrompt Then
                    saveFilename = FileFunctions.getExportFilename(pFilename, pTitle, "XML")
                End If
                Dim savedFilename As String = saveFDsToFile(saveFilename, pSaveIfTrueorExportIfFalse)
                If savedFilename <> "" Then
                    Return savedFilename
                End If
                ' Reached whenever saveFDsToFile returns "", including when the user declines to
                ' continue after conversion errors.
                MsgBox("Failed to save form store using file name " & pFilename, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "Filed to save form store")
            Catch ex As UnauthorizedAccessException
                MsgBox("The filename specified is not accessible due to permissions - please ensure that a different filename is used", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "File permission issue")
            Catch ex As Exception
                reportException(ex.ToString, "")
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Converts the store to XML, lets the user veto the save if the conversion logged
        ''' problems, keeps a backup of any existing file, then writes the new file. Returns the
        ''' path written, or "" if the save stops at any point.
        ''' </summary>
        Private Function saveFDsToFile(ByVal pFileName As String, ByVal pSaveIfTrueorExportIfFalse As Boolean) As String
            Try
                lastFilenameused = ""
                Dim xmlString As String
                ' Snapshot of the forms taken before conversion, so the Saved flags set at the end
                ' go to exactly the forms that were converted.
                Dim fdsToSave As New ArrayList
                If pFileName = "" Then
                    pFileName = FileFunctions.getExportFilename("", "Save as", "XML")
                End If
                lastFilenameused = pFileName
                Dim continueSave As Boolean
                For Each myFD As FormDefinition In _FS_Forms
                    fdsToSave.Add(myFD)
                Next
                ' Counters are zeroed first, so any count above zero after conversion was logged
                ' during this conversion.
                PririLia.velvivanLogger.ErrorCount = 0
                PririLia.velvivanLogger.CriticalCount = 0
                PririLia.velvivanLogger.ExceptionCount = 0
                _SavingMessages = ""
                xmlString = convertArrayOfFDs2XMLString(fdsToSave, pSaveIfTrueorExportIfFalse)
                continueSave = True
                ' An error, critical or exception count above zero stops the save unless the user
                ' answers Yes. The counters are zeroed again so the next save starts clean.
                If PririLia.velvivanLogger.ErrorCount > 0 Or PririLia.velvivanLogger.ExceptionCount > 0 Or PririLia.velvivanLogger.CriticalCount > 0 Then
                    PririLia.velvivanLogger.ErrorCount = 0
                    PririLia.velvivanLogger.CriticalCount = 0
                    PririLia.velvivanLogger.ExceptionCount = 0
                    continueSave = False
                    _SavingMessages = "Error in saving content :- " & vbCrLf & _SavingMessages & "Do you still want to open file?"
                    ' Answering No returns "" with no file written and no backup made.
                    If MsgBox(_SavingMessages, MsgBoxStyle.YesNo, "Error saving file") = MsgBoxResult.Yes Then
                        continueSave = True
                    End If
                End If
                If continueSave Then
                    Dim writer As System.IO.StreamWriter
                    ' The existing file is renamed rather than deleted. RenameFile takes a bare
                    ' name, so the backup stays in the same folder, for example forms.xml becomes
                    ' "forms XML yyyyMMdd_HHmmssff.bak". The ff part adds hundredths of a second
                    ' to keep names distinct.
                    If FileFunctions.checkFileExist(pFileName) Then
                        Dim baseName As String = System.IO.Path.GetFileNameWithoutExtension(pFileName)
                        Dim backupName As String = baseName & " XML " & String.Format("{0:yyyyMMdd_HHmmssff}.bak", DateTime.Now)
                        My.Computer.FileSystem.RenameFile(pFileName, backupName)
                    End If
                    ' The False argument overwrites rather than appends; the old content is
                    ' already safe in the backup.
                    writer = New System.IO.StreamWriter(pFileName, False, System.Text.Encoding.UTF8)
                    If writer Is Nothing Then
                        write("saveContextsToFile failed to save file", VELVIVANLogLevel.Information, "")
                        Return ""
                    End If
                    ' Finally closes the file even if Write throws. That exception then reaches
                    ' the outer handler and the method returns "".
                    Try
                        writer.Write(xmlString)
                    Finally
                        writer.Close()
                    End Try
                    ' Saved is set only after the write has completed, so a failed write leaves
                    ' every form marked as unsaved.
                    For Each savedFD As FormDefinition In fdsToSave
                        savedFD.Saved = True
                    Next
                    Return pFileName
                End If
            Catch ex As Exception
                reportException("Contexts - saveContextsToFile Exception ", ex.ToString)
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Parses the XML text into form definitions. It returns the list, possibly empty, when the
        ''' document loads. It returns Nothing when loadXML fails or an exception escapes, which
        ''' ImportFDs treats as a failed load.
        ''' </summary>
        Private Function ConvertXMLStringtoArrayOfFDs(ByVal XMLString As String) As List(Of FormDefinition)

            Dim myControlcount As Integer = 0
            Try
                Dim myFormDefinitions As New List(Of FormDefinition)

                'now, get the profiles and load them back into the field
                'create a new empty XML Document
                Dim xmlDoc As New MSXML2.DOMDocument60

                ' With async off, loadXML finishes parsing before it returns, so its Boolean
                ' result is final.
                xmlDoc.async = False
                If xmlDoc.loadXML(XMLString) Then
                    ' Form elements are grandchildren of the document: document, then root
                    ' element, then one element per form. Element names are never checked, only
                    ' their attributes.
                    For Each Node_eaFormProfile As MSXML2.IXMLDOMNode In xmlDoc.childNodes
                        'this will get any form definitions that were missed out in a previous call
                        ' This skips the xml processing instruction, which has no children.
                        If Node_eaFormProfile.hasChildNodes Then
                            For Each Node_eaFormDefinition As MSXML2.IXMLDOMNode In Node_eaFormProfile.childNodes

                                ' Restarted per form so control IDs count from 1 inside each form.
                                controlID = 0
                                Dim myFD As New FormDefinition
                                myFD.FDVersion = 0
                                ' The shared counter also used by AddNewFD, so every form loaded
                                ' or added in this process gets a distinct session ID. A form
                                ' later skipped by the version check still uses up one number.
                                SessionID = SessionID + 1
                                myFD.sessionID = SessionID

                                ' The form type is always Element; the cFormType value below
                                ' resets it to the same value.
                                myFD.EAFormType = velvivanObjectType.Element
                                ' Style text is held until all attributes are read and then
                                ' applied to the font.
                                Dim fstylevalue As String = ""
                                For Each sAttribute As MSXML2.IXMLDOMAttribute In Node_eaFormDefinition.attributes
                                    Select Case sAttribute.nodeName
                                        Case cFDVersion
                                            myFD.FDVersion = sAttribute.nodeValue
                                        Case cFormName
                                            myFD.Name = sAttribute.nodeValue
                                        ' The value is dropped on purpose.
                                        Case cFormVK
                                            'throw away and reset vk
                                        Case cFormType
                                            myFD.EAFormType = velvivanObjectType.Element
                                        Case cFormActiveStatus
                                            myFD.isActive = sAttribute.nodeValue
                                        Case cFormMDG
                                            myFD.MDG = sAttribute.nodeValue
                                        Case cFormMDGStereotype
                                            myFD.MDGStereotype = sAttribute.nodeValue
                                        Case cFormAncestorStereotype
                                            myFD.AncestorStereoType = sAttribute.nodeValue
                                        Case cFormElementType
                                            myFD.FormEAItemType = sAttribute.nodeValue
                                        Case cFormStereoTypes
                                            ' Saved with convertArrayListIntoCSV, so the two
                                            ' conversions must stay in step.
                                            myFD.Stereotypes = CSVArrayListConversion.convertComplexCSVtoArrayList(sAttribute.nodeValue)
                                        Case cFormGUID
                                            'ignore this
                                        Case cFormDiagramGUID
                                            'ignore this
                                        Case cFormText
                                            myFD.Tooltip = sAttribute.nodeValue
                                        Case cFormAuthor
                                            myFD.Author = sAttribute.nodeValue
                                        Case cFormNotes
                                            myFD.Notes = sAttribute.nodeValue
                                        Case cFormX
                                            ' Int truncates toward negative infinity after a
                                            ' numeric conversion, so "12.7" becomes 12.
                                            ' Non-numeric text throws, which fails the whole load.
                                            myFD.x = Int(sAttribute.nodeValue)
                                        Case cFormY
                                            myFD.y = Int(sAttribute.nodeValue)
                                        Case cFormWidth
                                            myFD.width = Int(sAttribute.nodeValue)
                                        Case cFormHeight
                                            myFD.Height = Int(sAttribute.nodeValue)
                                        Case cFormFont
                                            ' Builds the font from its saved text form. Any
                                            ' fFontStyle value is applied to it after the
                                            ' attribute loop.
                                            myFD.Font = FontConversions.convertFontInString2SDFontUK(sAttribute.nodeValue)
                                        Case cFormFontStyle
                                            ' Deferred because fFont may come after fFontStyle in
                                            ' attribute order. Applying the style here would then
                                            ' be lost when the font is replaced.
                                            fstylevalue = sAttribute.nodeValue
                                        Case cFormBackColor
                                            ' For an attribute node, value and nodeValue give the
                                            ' same text.
                                            myFD.BackColor = ColourConversions.convertHexARGBtoSDColor(sAttribute.value)
                                        Case cFormBackImage
                                            Try
                                                ' Values of 10 characters or fewer are treated as no
                                                ' image.
                                                If Len(sAttribute.nodeValue) > 10 Then
                                                    Dim bytes As Byte() = Convert.FromBase64String(sAttribute.nodeValue)

                                                    ' An unrecognised header moves on to the next
                                                    ' attribute through Continue For, leaving BackImage
                                                    ' unset without raising an error.
                                                    If GetImageFormat(bytes) = ImageFormat.unknown Then
                                                        Continue For
                                                    End If

                                                    ' The stream is left open, because an image made by
                                                    ' Image.FromStream needs its stream for as long as
                                                    ' the image is used. Position is reset so the image
                                                    ' is read from the first byte.
                                                    Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bytes, 0, bytes.Length)
                                                    ms.Write(bytes, 0, bytes.Length)
                                                    ms.Position = 0
                                                    myFD.BackImage = Image.FromStream(ms, True)
                                                End If
                                            Catch ex As Exception
                                                ' A bad image is logged and the other attributes are
                                                ' still read, so the form loads without a
                                                ' background.
                                                reportException("Failed to load back image for form :" & myFD.Name & " Message: " & ex.ToString, "")
                                            End Try
                                        Case cFormForeColor
                                            myFD.ForeColor = ColourConversions.convertHexARGBtoSDColor(sAttribute.value)
                                        Case cFormModified
                                            myFD.Modified = sAttribute.nodeValue
                                        Case cFormVersion
                                            myFD.FDVersion = sAttribute.nodeValue
                                        Case cFormReadOnly
                                            myFD.isReadOnly = sAttribute.nodeValue
                                        Case cFormIncludeDefaultScript
                                            myFD.IncludeDefaultScript = sAttribute.nodeValue
                                        Case cPreLoadScript
                                            Try
                                                If sAttribute.nodeValue <> "" Then
                                                    ' Three layouts are accepted: the cdtBin prefix
                                                    ' followed by base64, the bare cdtText prefix for an
                                                    ' empty script, or a plain base64 value with no
                                                    ' prefix.
                                                    If Strings.Left(sAttribute.nodeValue, lcdtBin) = cdtBin Then
                                                        Dim script_base64 As String
                                                        script_base64 = Strings.Right(sAttribute.nodeValue, Len(sAttribute.nodeValue) - lcdtBin)
                                                        Dim decoded_script() As Byte = Convert.FromBase64String(script_base64)

                                                        myFD.PreLoadScript = System.Text.Encoding.UTF8.GetString(decoded_script)
                                                    ElseIf Strings.Left(sAttribute.nodeValue, lcdtText) = cdtText Then
                                                        ' Any text after the cdtText prefix is discarded.
                                                        ' Save only writes this prefix on its own, for an
                                                        ' empty script.
                                                        myFD.PreLoadScript = ""
                                                    Else
                                                        ' A value with no prefix is decoded as base64 as a
                                                        ' whole. A value that is not base64 throws and is
                                                        ' logged below, leaving the script unset.
                                                        Dim decoded_script() As Byte = Convert.FromBase64String(sAttribute.nodeValue)
                                                        myFD.PreLoadScript = System.Text.Encoding.UTF8.GetString(decoded_script)
                                                    End If
                                                Else
                                                    myFD.PreLoadScript = ""
                                                End If
                                            Catch ex As Exception
                                                ' Only the script is lost; the rest of the form
                                                ' still loads.
                                                reportException("Failed to load PreLoadscript for form :" & myFD.Name & " Message: " & ex.ToString, "")
                                            End Try

                                        Case cFormUseMetaType
                                            myFD.useMetaTypes = sAttribute.nodeValue
                                        Case Else
                                            ' Unknown form attributes are only logged at
                                            ' Information level and do not stop the load.
                                            write("Form attributes not covered " & sAttribute.value, VELVIVANLogLevel.Information, "")
                                    End Select
                                Next

                                ' Version gate. A form whose version parses to more than 1.1 is
                                ' skipped. For example, "1.0" is loaded and "2.0" is not.
                                Select Case myFD.FDVersion
                                    Case ""
                                        'then we have version 1.0 - backimage always would have been assigned
                                    Case Else
                                        ' The invariant culture makes "1.1" parse with a dot under
                                        ' any regional settings. Non-numeric text throws to the
                                        ' outer handler, which makes the whole load return
                                        ' Nothing.
                                        Dim fdVersionNumber As Single = Convert.ToSingle(myFD.FDVersion, System.Globalization.CultureInfo.InvariantCulture)
                                        If fdVersionNumber > 1.1! Then
                                            ' Continue For here moves to the next form element, so
                                            ' the skipped form and its controls are never added.
                                            RaiseEvent WriteMessage("**** Form " & myFD.Name & " is in Form Definition Format version " & fdVersionNumber & " and has not been imported ****")
                                            Continue For

                                        End If
                                End Select
                                If fstylevalue <> "" Then
                                    ' The saved style is the integer value of FontStyle. For
                                    ' example, "3" gives Bold Or Italic, with Bold = 1 and Italic
                                    ' = 2, applied on top of the loaded font.
                                    myFD.Font = New Font(myFD.Font, CType(CInt(fstylevalue), FontStyle))
                                End If

                                ' Every child of a form element is treated as a controls
                                ' container, and each of its children is read as one control.
                                If Node_eaFormDefinition.hasChildNodes Then
                                    For Each Node_Controls As MSXML2.IXMLDOMNode In Node_eaFormDefinition.childNodes

                                        For Each sControl As MSXML2.IXMLDOMNode In Node_Controls.childNodes

                                            Dim myControl As New eaFormsFDConvertor.OldFormDefinitions.ControlDefinition
                                            Dim cfstylevalue As String = ""
                                            ' Attributes are handled in document order, and some
                                            ' cases depend on earlier ones: the data grid check
                                            ' needs cType, and the default value decoding needs
                                            ' cValue.
                                            For Each sAttribute As MSXML2.IXMLDOMAttribute In sControl.attributes
                                                Select Case sAttribute.nodeName
                                                    Case cControlType
                                                        myControl.ControlType = sAttribute.nodeValue
                                                    Case cControlName
                                                        myControl.Name = sAttribute.nodeValue
                                                    Case cControlGUID
                                                        myControl.GUID = sAttribute.nodeValue
                                                    Case cControlFormGUID
                                                        'ignore the form and diagram GUIDs - these are for DB debugging only
                                                    Case cControlDiagramGUID
                                                        'ignore the form and diagram GUIDs - these are for DB debugging only

                                                    Case cControlText
                                                        myControl.Text = sAttribute.nodeValue
                                                    Case cControlXLocation
                                                        ' Position, size and the other typed properties are
                                                        ' assigned from strings, relying on VB's implicit
                                                        ' conversion to each property's type.
                                                        myControl.x = sAttribute.nodeValue
                                                    Case cControlyLocation
                                                        myControl.y = sAttribute.nodeValue
                                                    Case cControlWidth
                                                        myControl.width = sAttribute.nodeValue
                                                    Case cControlHeight
                                                        myControl.height = sAttribute.nodeValue
                                                    Case cControlTabOrder
                                                        myControl.TabOrder = sAttribute.nodeValue
                                                    Case cControlEnabled
                                                        myControl.Enabled = sAttribute.nodeValue
                                                    Case cControlBackColor
                                                        myControl.BackColor = sAttribute.nodeValue
                                                    Case cControlBackImage
                                                        Try
                                                            ' Control images use a 100-character threshold,
                                                            ' compared with 10 for form images; shorter values
                                                            ' are ignored.
                                                            If Len(sAttribute.nodeValue) > 100 Then
                                                                Dim bytes As Byte() = Convert.FromBase64String(sAttribute.nodeValue)

                                                                If GetImageFormat(bytes) = ImageFormat.unknown Then
                                                                    ' As with form images, an unrecognised header skips
                                                                    ' only this attribute.
                                                                    Continue For
                                                                End If

                                                                Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bytes, 0, bytes.Length)
                                                                ms.Write(bytes, 0, bytes.Length)
                                                                ms.Position = 0
                                                                myControl.BackImage = Image.FromStream(ms, True)
                                                            End If
                                                        Catch ex As Exception
                                                            reportException("Failed to save back image for control :" & myControl.Name & " on form " & myFD.Name & " Message: " & ex.ToString, "")
                                                        End Try
                                                    Case cControlForeColor
                                                        myControl.ForeColor = sAttribute.nodeValue
                                                    Case cControlAnchor
                                                        myControl.Anchor = sAttribute.nodeValue
                                                    Case cControlAutosize
                                                        myControl.Autosize = sAttribute.nodeValue
                                                    Case cControlNextPlace
                                                        myControl.NextPlace = sAttribute.nodeValue
                                                    Case cControlValue
                                                        ' A data grid definition is parsed only when cType
                                                        ' was read first and equals "eaformsdatagrid"
                                                        ' exactly. A failure there keeps the plain Value and
                                                        ' is logged.
                                                        myControl.Value = sAttribute.nodeValue
                                                        Try
                                                            If myControl.ControlType = "eaformsdatagrid" Then
                                                                Dim mydg As DGDefinition = New DGDefinition
                                                                mydg.DeSerialise(sAttribute.nodeValue)
                                                                myControl.DGDefinition = mydg
                                                            End If
                                                        Catch ex As Exception
                                                            reportException("Failed to decode and serialise Datagrid for control:" & myControl.Name & " on form " & myFD.Name & " Message: " & ex.ToString, "")
                                                        End Try

                                                    Case cControlDefaultValue
                                                        ' The prefix decides the decoding. For example,
                                                        ' "dt=text:none;Hello" gives Hello, and a cdtBin
                                                        ' value is base64-decoded as UTF-8.
                                                        If Strings.Left(sAttribute.nodeValue, lcdtBin) = cdtBin Then
                                                            Dim script_base64 As String
                                                            script_base64 = Strings.Right(sAttribute.nodeValue, Len(sAttribute.nodeValue) - lcdtBin)
                                                            Try
                                                                Dim decoded_script() As Byte = Convert.FromBase64String(script_base64)
                                                                myControl.DefaultValue = System.Text.Encoding.UTF8.GetString(decoded_script)
                                                            Catch ex As Exception
                                                                reportException("Failed to convert script on save :" & myControl.Name & " on form " & myFD.Name & " Message: " & ex.ToString, "")
                                                            End Try
                                                        ElseIf Strings.Left(sAttribute.nodeValue, lcdtText) = cdtText Then
                                                            myControl.DefaultValue = Strings.Right(sAttribute.nodeValue, Len(sAttribute.nodeValue) - lcdtText)
                                                        Else
                                                            ' Unprefixed values are treated as base64 scripts
                                                            ' only when Value is one of these four script
                                                            ' actions. Other unprefixed values are kept as
                                                            ' written, and this works only if cValue came
                                                            ' earlier in the element.
                                                            If myControl.Value = "Save and run script" Or myControl.Value = "Run script and conditionally Save" Or myControl.Value = "Run script" Or myControl.Value = "Conditional next form" Then
                                                                Try
                                                                    Dim decoded_script() As Byte = Convert.FromBase64String(sAttribute.nodeValue)
                                                                    myControl.DefaultValue = System.Text.Encoding.UTF8.GetString(decoded_script)
                                                                Catch ex As Exception
                                                                    reportException("Failed to convert script on save :" & myControl.Name & " on form " & myFD.Name & " Message: " & ex.ToString, "")
                                                                End Try
                                                            Else
                                                                myControl.DefaultValue = sAttribute.nodeValue
                                                            End If
                                                        End If
                                                    Case cControlFont
                                                        myControl.Font = FontConversions.convertFontInString2SDFontUK(sAttribute.nodeValue)
                                                    Case cControlBorderStyle
                                                        myControl.BorderStyle = sAttribute.nodeValue
                                                    Case cControlTextAlign
                                                        myControl.TextAlign = sAttribute.nodeValue
                                                    Case cControlAllowDrop
                                                        myControl.AllowDrop = sAttribute.nodeValue
                                                    Case cControlReadOnly
                                                        myControl.isReadOnly = sAttribute.nodeValue
                                                    Case cControlMandatory
                                                        myControl.Mandatory = sAttribute.nodeValue
                                                    Case cControlToolTip
                                                        myControl.ToolTip = sAttribute.nodeValue
                                                    Case cControlREName
                                                        myControl.RelatedElementName = sAttribute.nodeValue
                                                    Case cControlRET
                                                        myControl.RelatedElementType = sAttribute.nodeValue
                                                    Case cControlREST
                                                        myControl.RelatedElementStereotype = sAttribute.nodeValue
                                                    Case cControlRCT
                                                        myControl.RelatedConnectorType = sAttribute.nodeValue
                                                    Case cControlRCST
                                                        myControl.RelatedConnectorStereotype = sAttribute.nodeValue
                                                    Case cComboListSource
                                                        myControl.ComboListSource = sAttribute.nodeValue
                                                    Case cComboListStyle
                                                        myControl.ComboListStyle = sAttribute.nodeValue
                                                    Case cComboListSorted
                                                        myControl.ComboListSorted = sAttribute.nodeValue
                                                    Case cSaveOnChange
                                                        myControl.SaveOnChange = sAttribute.nodeValue
                                                    Case cControlIncludeDefaultScript
                                                        myControl.IncludeDefaultScript = sAttribute.nodeValue
                                                    Case Else
                                                        ' Unknown control attributes are reported as
                                                        ' application errors rather than information
                                                        ' messages, but the control is still loaded.
                                                        reportApplicationError("Unknown case in Control profile load" & sAttribute.nodeName & " in form " & myFD.Name, "")
                                                End Select
                                            Next

                                            'this stuff set the font style if this is added later (as part of a Vista enablement patch)
                                            If cfstylevalue <> "" Then
                                                myControl.Font = New Font(myControl.Font, CType(CInt(cfstylevalue), FontStyle))
                                            End If

                                            ' Numbering within the form, and FormID ties the
                                            ' control to the form's session ID in the same way
                                            ' AddNewFD does.
                                            controlID = controlID + 1
                                            myControl.ControlID = controlID
                                            myControl.FormID = myFD.sessionID

                                            '14/03/12 convert the control definition structure to the appropriate class in the new control class set, before storing
                                            ' The old definition is converted before storing, so
                                            ' Controls holds the new I_ControlProperties classes.
                                            myFD.Controls.Add(ConvertOld2New.convertControl(myControl))
                                            ' A running total across all forms, used for the
                                            ' closing count message.
                                            myControlcount = myControlcount + 1
                                        Next
                                    Next

                                End If
                                If Not myFD Is Nothing Then
                                    myFormDefinitions.Add(myFD)
                                    ' One message per form added to the result list.
                                    RaiseEvent WriteMessage("Imported Form Definition: " & myFD.Name)
                                End If
                            Next
                        End If
                    Next
                    ' The counts cover only the forms and controls actually added, not the skipped
                    ' ones.
                    RaiseEvent WriteMessage("Number of Form Definitions imported = " & myFormDefinitions.Count)
                    RaiseEvent WriteMessage("Number of controls imported = " & myControlcount)
                    Return myFormDefinitions
                End If
            Catch ex As Exception
                reportException("eaForms Profile ReadFromXMLString exception : ", ex.ToString)
            End Try
            ' Reached after a parse failure or a caught exception. Callers must test for Nothing
            ' before using the result.
            Return Nothing
        End Function

        ' Determine image format by byte checking
        Public Enum ImageFormat
            ''' <summary>
            ''' Inside FS_FormStore, ImageFormat refers to this enum and not to
            ''' System.Drawing.Imaging.ImageFormat, which is why the save code writes the drawing
            ''' type in full.
            ''' </summary>
            bmp
            jpeg
            gif
            tiff
            png
            ''' <summary>
            ''' The result that makes both image loaders skip the attribute.
            ''' </summary>
            unknown
        End Enum
        ''' <summary>
        ''' Compares the leading bytes with each signature, and the first match wins. An array
        ''' shorter than a signature never matches it, so an empty array gives unknown. JPEG data
        ''' matches on its start-of-image marker followed by any other marker. Any other header
        ''' gives unknown, so the load skips that image.
        ''' </summary>
        Public Shared Function GetImageFormat(ByVal bytes As Byte()) As ImageFormat
            Dim bmp = System.Text.Encoding.ASCII.GetBytes("BM")
            Dim gif = System.Text.Encoding.ASCII.GetBytes("GIF")
            Dim png As Byte() = {137, 80, 78, 71}
            Dim tiff As Byte() = {73, 73, 42}
            Dim tiff2 As Byte() = {77, 77, 42}
            Dim jpeg As Byte() = {255, 216, 255}
            Dim jpeg2 As Byte() = {255, 216, 255, 225}

            If bmp.SequenceEqual(bytes.Take(bmp.Length)) Then
                Return ImageFormat.bmp
            End If

            If gif.SequenceEqual(bytes.Take(gif.Length)) Then
                Return ImageFormat.gif
            End If

            If png.SequenceEqual(bytes.Take(png.Length)) Then
                Return ImageFormat.png
            End If

            If tiff.SequenceEqual(bytes.Take(tiff.Length)) Then
                Return ImageFormat.tiff
            End If

            If tiff2.SequenceEqual(bytes.Take(tiff2.Length)) Then
                Return ImageFormat.tiff
            End If

            If jpeg.SequenceEqual(bytes.Take(jpeg.Length)) Then
                Return ImageFormat.jpeg
            End If

            If jpeg2.SequenceEqual(bytes.Take(jpeg2.Length)) Then
                Return ImageFormat.jpeg
            End If

            ' Also the result for an empty array or any header not listed above.
            Return ImageFormat.unknown
        End Function

        ''' <summary>
        ''' Builds the whole XML document for the given forms and returns its text. A form or
        ''' control that fails is logged, marks its form as errored and is left partly written, and
        ''' the loop carries on. The returned text can therefore be partial, which is why
        ''' saveFDsToFile checks the logger counts before writing.
        ''' </summary>
        Friend Function convertArrayOfFDs2XMLString(pArrayOfFormDefinitions As ArrayList, pSaveTrueorExportFalse As Boolean) As String
            'this is the subroutine that saves the form type profiles and also the application profile extension selected in the eaForms application properties window
            Dim fdcount As Integer
            Dim controlcount As Integer
            ' Created outside the Try, so even after a failure the XML built so far is returned.
            Dim xmlDoc As New MSXML2.DOMDocument60
            fdcount = 0
            controlcount = 0
            Try
                Dim control As MSXML2.IXMLDOMElement
                Dim attrControlType As MSXML2.IXMLDOMAttribute

                Dim form As MSXML2.IXMLDOMElement
                Dim formAttr As MSXML2.IXMLDOMAttribute

                Dim controls As MSXML2.IXMLDOMElement

                'opening bracket
                xmlDoc.async = False
                ' Parsing options only; the values written here are either plain attributes or
                ' base64, so whitespace handling does not change them.
                xmlDoc.validateOnParse = False
                xmlDoc.preserveWhiteSpace = True
                'create dec
                xmlDoc.appendChild(xmlDoc.createProcessingInstruction("xml", "version='1.0'"))

                'create a comment
                xmlDoc.createComment("eaForm Profiles")

                'create a doc element for the eaActions node
                Dim nodeApplicationProfile As MSXML2.IXMLDOMElement
                ' Root element that the loader's outer loop descends through. Only its children's
                ' attributes are read back.
                nodeApplicationProfile = xmlDoc.appendChild(xmlDoc.createElement("eaFormProfiles"))

                'save form definitions
                For Each myFD As FormDefinition In pArrayOfFormDefinitions
                    ' Per-form flag. An errored form is still in the document, but it is not
                    ' counted or announced as exported.
                    Dim HasError As Boolean = False
                    Try
                        ' The form name is filtered to valid name characters. The fixed prefix
                        ' makes the element name start with a letter even when the form name
                        ' starts with a digit or is filtered to nothing.
                        form = xmlDoc.createElement(MakeValidElementName("FORM_FOR_" & myFD.Name))
                        'create the form element
                        nodeApplicationProfile.appendChild(form)

                        formAttr = xmlDoc.createAttribute(cFormName)
                        formAttr.nodeValue = myFD.Name
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormType)
                        ' Written for completeness; the loader always sets the type to Element
                        ' whatever this value is.
                        formAttr.nodeValue = myFD.EAFormType
                        form.setAttributeNode(formAttr)


                        formAttr = xmlDoc.createAttribute(cFormActiveStatus)
                        formAttr.nodeValue = myFD.isActive
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormReadOnly)
                        formAttr.nodeValue = myFD.isReadOnly
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormUseMetaType)
                        formAttr.nodeValue = myFD.useMetaTypes
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormMDG)
                        formAttr.nodeValue = myFD.MDG
                        form.setAttributeNode(formAttr)


                        formAttr = xmlDoc.createAttribute(cFormElementType)
                        formAttr.nodeValue = myFD.FormEAItemType
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormMDGStereotype)
                        formAttr.nodeValue = myFD.MDGStereotype
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormAncestorStereotype)
                        formAttr.nodeValue = myFD.AncestorStereoType
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormVersion)
                        formAttr.nodeValue = "1.5"
                        form.setAttributeNode(formAttr)


                        formAttr = xmlDoc.createAttribute(cFormStereoTypes)
                        ' Read back with convertComplexCSVtoArrayList.
                        formAttr.nodeValue = CSVArrayListConversion.convertArrayListIntoCSV(myFD.Stereotypes)
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormAuthor)
                        formAttr.nodeValue = myFD.Author
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormNotes)
                        formAttr.nodeValue = myFD.Notes
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormModified)
                        formAttr.nodeValue = myFD.Modified
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormText)
                        formAttr.nodeValue = myFD.Tooltip
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormX)
                        formAttr.nodeValue = myFD.x
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormY)
                        formAttr.nodeValue = myFD.y
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormWidth)
                        formAttr.nodeValue = myFD.width
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormHeight)
                        formAttr.nodeValue = myFD.Height
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormFont)
                        ' The font is written as text here and its style as a separate integer
                        ' below, which the loader recombines.
                        formAttr.nodeValue = FontConversions.convertFontToUKString(myFD.Font)
                        form.setAttributeNode(formAttr)


                        formAttr = xmlDoc.createAttribute(cFormFontStyle)
                        ' The style's integer value, for example 3 for Bold Or Italic, because the
                        ' loader parses it with CInt.
                        formAttr.nodeValue = myFD.Font.Style
                        form.setAttributeNode(formAttr)


                        formAttr = xmlDoc.createAttribute(cFormBackColor)
                        formAttr.nodeValue = ColourConversions.convertSDColorToRGBHEXString(myFD.BackColor)
                        form.setAttributeNode(formAttr)


                        ' The attribute is created every time but attached only when there is an
                        ' image. An absent attribute therefore means no background on load.
                        formAttr = xmlDoc.createAttribute(cFormBackImage)
                        Try
                            'see if not null
                            If Not myFD.BackImage Is Nothing Then
                                ' Saving in RawFormat keeps the image's own encoding, so its
                                ' header matches one of the signatures the loader checks.
                                Dim format As System.Drawing.Imaging.ImageFormat = myFD.BackImage.RawFormat
                                myFD.BackImage.Tag = "HOW"
                                Dim imageBytes As Byte()

                                Using ms As New System.IO.MemoryStream()
                                    myFD.BackImage.Save(ms, format)
                                    imageBytes = ms.ToArray()
                                End Using


                                formAttr.nodeValue = System.Convert.ToBase64String(imageBytes)

                                form.setAttributeNode(formAttr)
                            End If
                        Catch ex As Exception
                            HasError = True
                            ' Messages are collected on the shared RTFS instance. saveFDsToFile
                            ' shows them in its prompt when it runs on that same instance.
                            RTFS._SavingMessages = RTFS._SavingMessages & "Failed to save form back image for Form " & myFD.Name & " Message: " & ex.ToString & vbCrLf
                            reportException("Failed to save form back image for Form " & myFD.Name & " Message: " & ex.ToString, "")
                        End Try


                        formAttr = xmlDoc.createAttribute(cFormForeColor)
                        formAttr.nodeValue = ColourConversions.convertSDColorToRGBHEXString(myFD.ForeColor)
                        form.setAttributeNode(formAttr)

                        formAttr = xmlDoc.createAttribute(cFormIncludeDefaultScript)
                        formAttr.nodeValue = myFD.IncludeDefaultScript
                        form.setAttributeNode(formAttr)

                        Try
                            Dim myscript As String
                            myscript = myFD.PreLoadScript
                            ' Only an export merges the default script into the pre-load script
                            ' through getRTScript. A design save keeps the script as edited, so
                            ' the default script is not stored back into design files.
                            If myFD.IncludeDefaultScript = True And pSaveTrueorExportFalse = False Then
                                myscript = RTFS.getRTScript(myscript, True)
                            End If

                            formAttr = xmlDoc.createAttribute(cPreLoadScript)
                            ' This tests the script to write, so an export that merges the default
                            ' script writes it even for an empty pre-load script. An empty script is
                            ' written as the bare text prefix, which the loader reads back as "".
                            If myscript <> "" Then

                                ' UTF-8 bytes encoded as base64 behind the cdtBin prefix, which is
                                ' the first layout the loader accepts.
                                Dim script_bytes As [Byte]() = System.Text.Encoding.UTF8.GetBytes(myscript)
                                formAttr.nodeValue = cdtBin & System.Convert.ToBase64String(script_bytes)
                            Else
                                formAttr.nodeValue = cdtText
                            End If
                            form.setAttributeNode(formAttr)
                        Catch ex As Exception
                            HasError = True
                            RTFS._SavingMessages = RTFS._SavingMessages & "Failed to convert default value (pre-load script) :" & ex.ToString & " for form " & myFD.Name & " Message: " & ex.ToString & vbCrLf
                            reportException("Failed to convert default value (pre-load script) :" & ex.ToString & " for form " & myFD.Name & " Message: " & ex.ToString, "")
                        End Try

                        'here we have a child element which is dynamic - uses the control object name to identify the control type
                        controls = xmlDoc.createElement(MakeValidElementName("CONTROLS_FOR_" & myFD.Name))
                        'create the controls element
                        form.appendChild(controls)


                        ' Controls holds the new property classes, as the loader converts old
                        ' definitions before storing them.
                        For Each myControl As I_ControlProperties In myFD.Controls
                            Try
                                If myControl Is Nothing Then
                                    Continue For
                                End If

                                ' Putting the type first means the element name starts with a
                                ' letter. Names that filter to the same text are allowed, since
                                ' the loader ignores element names.
                                Dim myname As String = myControl.controltype.ToString & "_" & myControl.name
                                control = xmlDoc.createElement(MakeValidElementName(myname))
                                controls.appendChild(control)

                                '10/07/10 reconstitute the control based on the new type
                                Select Case myControl.controltype
                                    ' The serializer must be built for the control's concrete
                                    ' class, because Serialize is given an I_ControlProperties
                                    ' reference.
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.Button
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.ButtonProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.CheckBox
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.CheckBoxProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.ComboBox
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.ComboBoxProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.Label
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.LabelProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.LinkLabel
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.LinkLabelProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.ListView
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.ListViewProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.RichTextBox
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.RichTextBoxProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.TextBox
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.TextBoxProperties))
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.DataGridView
                                        ' The extra types let the serializer write the nested grid
                                        ' definition, target and column objects.
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.DataGridViewProperties), {GetType(eaFormsFDConvertor.ControlProperties.DGDefinition), GetType(eaFormsFDConvertor.ControlProperties.DGTarget), GetType(eaFormsFDConvertor.ControlProperties.DGColumn)})
                                    Case eaFormsFDConvertor.ControlProperties.ControlProperties.ControlTypes.RelatedElement
                                        xml_serializer = New XmlSerializer(GetType(eaFormsFDConvertor.ControlProperties.RelatedElementProperties))

                                End Select

                                ' A fresh writer for each control, so one control's XML never runs
                                ' into the next.
                                string_writer = New System.IO.StringWriter
                                xml_serializer.Serialize(string_writer, myControl)
                                Dim xmlString As String = string_writer.ToString
                                string_writer.Close()

                                attrControlType = xmlDoc.createAttribute(cControlType)
                                ' The value is the control type in brackets followed by the base64
                                ' of its serialized XML, for example [TextBox] followed by the
                                ' encoded text.
                                attrControlType.nodeValue = "[" & myControl.controltype.ToString & "]" & encode(xmlString)
                                control.setAttributeNode(attrControlType)
                                controlcount = controlcount + 1
                            Catch ex As Exception
                                ' One failed control marks its form as errored, but the remaining
                                ' controls are still written.
                                HasError = True
                                RTFS._SavingMessages = RTFS._SavingMessages & "Failed to save control " & myControl.name & " on form definition " & myFD.Name & vbCrLf
                                reportException("Failed to save control " & myControl.name & " on form definition " & myFD.Name, "")
                            End Try
                        Next
                    Catch ex As Exception
                        HasError = True
                        RTFS._SavingMessages = RTFS._SavingMessages & "Failed to save form definition - " & myFD.Name & vbCrLf
                        reportException("Failed to save form definition - " & myFD.Name, "")
                    End Try
                    If HasError = False Then
                        fdcount = fdcount + 1
                        RaiseEvent WriteMessage("Exported Form Definition: " & myFD.Name)
                    End If
                Next
            Catch ex As Exception
                ' A failure outside any single form ends the loop. The XML built up to that point
                ' is still returned.
                RTFS._SavingMessages = RTFS._SavingMessages & "Error in xml save" & ex.ToString & vbCrLf
                write("Error in xml save" & ex.ToString, VELVIVANLogLevel.Information, "")
            End Try
            RaiseEvent WriteMessage("Number of Form Definitions export = " & fdcount)
            RaiseEvent WriteMessage("Number of controls exported = " & controlcount)


            ' The document's text, including the xml declaration added above.
            Return xmlDoc.xml
        End Function

        ''' <summary>
        ''' Base64 of the UTF-8 bytes lets serialized XML, with its markup and any non-ASCII text,
        ''' sit inside one attribute value. Reversing it means a base64 decode followed by a UTF-8
        ''' decode.
        ''' </summary>
        Private Function encode(ByVal pString As String) As String
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(pString)
            Return Convert.ToBase64String(bytes)
        End Function

        ''' <summary>
        ''' Keeps only ASCII letters, digits and underscore, dropping every other character. For
        ''' example, "FORM_FOR_My Form-1" becomes "FORM_FOR_MyForm1". Callers add a leading prefix
        ''' so the result can start an element name, and an exception gives "NOTSET".
        ''' </summary>
        Private Function MakeValidElementName(pName As String) As String
            Try
                Dim eaResult As System.Text.StringBuilder = New System.Text.StringBuilder()
                For Each c As Char In pName
                    ' Ranges by character code: 65-90 are A-Z, 48-57 are 0-9, 97-122 are a-z, and
                    ' 95 is underscore.
                    If (Asc(c) > 64 And Asc(c) < 91) Or (Asc(c) > 47 And Asc(c) < 58) Or (Asc(c) > 96 And Asc(c) < 123) Or Asc(c) = 95 Then
                        eaResult.Append(c)
                    End If
                Next
                Return eaResult.ToString
            Catch ex As Exception
                Return "NOTSET"
            End Try

        End Function
    End Class
End Namespace
