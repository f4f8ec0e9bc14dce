Imports eaFormsFDConvertor
Imports eaFormsFDConvertor.FormStore

Public Class ConvertorWindowTests

    ''' <summary>
    ''' This is the shared default instance that the application reads. Tests change it before a
    ''' window is built, because the window takes its file names and warning flags from it as it
    ''' opens.
    ''' </summary>
    Friend Shared ReadOnly Property Settings As eaFormsFDConvertor.My.MySettings
        Get
            Return eaFormsFDConvertor.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' A new instance reads the values back from the settings store, so asserts on it check what
    ''' was saved rather than what the default instance holds in memory.
    ''' </summary>
    Private Shared Function Saved() As eaFormsFDConvertor.My.MySettings
        Return New eaFormsFDConvertor.My.MySettings()
    End Function

    ''' <summary>
    ''' Starts the main window as a user who has already accepted the warning for good.
    ''' </summary>
    Friend Shared Function StartMainWindow() As frmMain
        ' Both flags are set the way the accept-and-do-not-show path in
        ' AcceptRiskOpensTheMainWindowAndCanStopTheWarning leaves them, so no warning window holds
        ' up the start.
        Settings.WarningAccepted = True
        Settings.DoNotDisplayWarning = True
        Dim main As New frmMain
        main.Show()
        Return main
    End Function

    Private Shared Sub DoubleClick(ByVal pBox As TextBox, ByVal pHandler As String)
        ' Calls the non-public Control handler named by pHandler through reflection, raising the
        ' double click a user would make: left button, two clicks, at 5,5, no wheel movement.
        GetType(Control).GetMethod(pHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pBox, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
    End Sub

    <Fact>
    Public Sub StartShowsTheWarningAndCancelLeavesNoStore()
        Ui.Run(Sub()
                   ' With the warning not accepted, opening frmMain shows the warning. The handler
                   ' below is set up before the window is built so that it can answer the warning.
                   Settings.WarningAccepted = False
                   Settings.ImportFileName = "kept.xml"
                   ' Cleared so the Null assert shows that answering No created no form store.
                   FS_FormStore.RTFS = Nothing
                   Dim warningText As String = ""
                   Ui.WhenShown("**** WARNING  ****", Sub(shown)
                                                         Dim warning As frmWarning = CType(shown, frmWarning)
                                                         warningText = warning.rtbWarning.Text
                                                         warning.btNo.PerformClick()
                                                     End Sub)
                   Dim main As New frmMain
                   main.Show()
                   Assert.Contains("Keep a copy of the input file", warningText)
                   Assert.Null(FS_FormStore.RTFS)
                   ' The saved name kept.xml is not put in the box after No.
                   Assert.Equal("", main.tbImportFilename.Text)
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AcceptRiskOpensTheMainWindowAndCanStopTheWarning()
        Ui.Run(Sub()
                   Settings.WarningAccepted = False
                   Settings.DoNotDisplayWarning = False
                   Settings.ImportFileName = "last import.xml"
                   Settings.ExportFileName = "last export.xml"
                   FS_FormStore.RTFS = Nothing
                   Ui.WhenShown("**** WARNING  ****", Sub(shown)
                                                         Dim warning As frmWarning = CType(shown, frmWarning)
                                                         ' Ticking do-not-show before accepting must persist
                                                         ' both flags, which is checked through Saved below.
                                                         warning.chkDoNotShowAgain.Checked = True
                                                         warning.btAcceptRisk.PerformClick()
                                                     End Sub)
                   Dim main As New frmMain
                   main.Show()
                   Assert.Equal("last import.xml", main.tbImportFilename.Text)
                   Assert.Equal("last export.xml", main.tbExportFilename.Text)
                   Assert.NotNull(FS_FormStore.RTFS)
                   Assert.True(Saved.WarningAccepted And Saved.DoNotDisplayWarning)
                   main.Close()

                   Dim shownAgain As Boolean = False
                   ' WhenShown returns its timer so the watch can be stopped once the second
                   ' window is open. shownAgain stays False only if no warning appeared.
                   Dim watch As Windows.Forms.Timer = Ui.WhenShown("**** WARNING  ****", Sub(shown)
                                                         shownAgain = True
                                                         shown.Close()
                                                     End Sub)
                   main = New frmMain
                   main.Show()
                   watch.Dispose()
                   Assert.False(shownAgain)
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FileNamesAreChosenInTheDialogsAndKept()
        Ui.Run(Sub()
                   Dim main As frmMain = StartMainWindow()
                   Dim importName As String = Ui.TempPath("chosen import.xml")
                   ' The file is written empty so that it exists, since an open dialog by default
                   ' takes only existing files.
                   IO.File.WriteAllText(importName, "")
                   Ui.ChooseFile("Load file", importName)
                   main.btSelectImportFilename.PerformClick()
                   Assert.Equal(importName, main.tbImportFilename.Text)
                   Assert.Equal(importName, Saved.ImportFileName)

                   Dim clickedName As String = Ui.TempPath("clicked import.xml")
                   IO.File.WriteAllText(clickedName, "")
                   Ui.ChooseFile("Load file", clickedName)
                   ' The import box answers a mouse double click and the export box a plain double
                   ' click, so each is raised through its own handler.
                   DoubleClick(main.tbImportFilename, "OnMouseDoubleClick")
                   Assert.Equal(clickedName, Saved.ImportFileName)
                   ' The next Load file dialog is cancelled, and the box must keep the name from
                   ' the double click.
                   Ui.WhenShown("Load file", Sub(dialog) Ui.AllControls(dialog).OfType(Of Button).First(Function(b) b.Text = "Cancel").PerformClick())
                   main.btSelectImportFilename.PerformClick()
                   Assert.Equal(clickedName, main.tbImportFilename.Text)

                   ' No file is written here, because a save dialog takes a name that does not yet
                   ' exist.
                   Dim exportName As String = Ui.TempPath("chosen export.xml")
                   Ui.ChooseFile("Select output filename", exportName)
                   main.btExportFilename.PerformClick()
                   Assert.Equal(exportName, main.tbExportFilename.Text)
                   Assert.Equal(exportName, Saved.ExportFileName)

                   exportName = Ui.TempPath("clicked export.xml")
                   Ui.ChooseFile("Select output filename", exportName)
                   DoubleClick(main.tbExportFilename, "OnDoubleClick")
                   Assert.Equal(exportName, Saved.ExportFileName)
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpWindow()
        Ui.Run(Sub()
                   Dim main As frmMain = StartMainWindow()
                   main.btHelp.PerformClick()
                   Dim help As frmHelp = Application.OpenForms.OfType(Of frmHelp).Single
                   Assert.True(help.Visible)
                   ' The help text must include the step name.
                   Assert.Contains("Import Form Definitions", help.tbHelp.Text)
                   help.Close()
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearMessageWindowEmptiesTheMessages()
        Ui.Run(Sub()
                   Dim main As frmMain = StartMainWindow()
                   ' A message is written first so the clear has something to remove.
                   main.writeMessage("a message")
                   main.btClearMessageWindow.PerformClick()
                   Assert.Empty(main.MessageWindow.Items)
                   main.Close()
               End Sub)
    End Sub

End Class
