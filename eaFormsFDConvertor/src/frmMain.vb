' Main window that gates startup behind a warning dialog, then lets the user pick an XML input
' file and an XML output file, load form definitions into the shared form store, and save them
' back out. Both filenames live in application settings, so they reappear on the next run. The
' form store is created and its message event is hooked only once the warning has been passed. The
' import and export handlers return early while no store exists. Progress lines from this form and
' from the store all go to the same message list.
Imports System.Windows.Forms
Imports System.IO

Public Class frmMain

    ''' <summary>
    ''' Backed by user settings and saved on every assignment, so each change of the chosen input
    ''' file persists immediately.
    ''' </summary>
    Private Property importFilename() As String
        Get
            Return My.Settings.ImportFileName
        End Get
        Set(ByVal value As String)
            My.Settings.ImportFileName = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as importFilename: each set writes and saves the setting.
    ''' </summary>
    Private Property exportFilename() As String
        Get
            Return My.Settings.ExportFileName
        End Get
        Set(ByVal value As String)
            My.Settings.ExportFileName = value
            My.Settings.Save()
        End Set
    End Property

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Because Or is used, the warning appears unless the risk was accepted and the user also
        ' chose not to see it again.
        If Not My.Settings.WarningAccepted Or Not My.Settings.DoNotDisplayWarning Then
            Dim warning As New frmWarning
            warning.TopMost = True

            ' Only the accept button sets OK. Closing the modal form any other way yields a non-OK
            ' result.
            Select Case warning.ShowDialog
                Case Windows.Forms.DialogResult.OK
                Case Else
                    ' Leaving here skips filling the textboxes, creating the store and hooking its
                    ' messages, so the import and export buttons do nothing.
                    Return
            End Select
        End If

        tbImportFilename.Text = importFilename
        tbExportFilename.Text = exportFilename
        ' The store is held in a shared field, and the import and export handlers reach it through
        ' that field.
        FormStore.FS_FormStore.RTFS = New FormStore.FS_FormStore
        ' Routes messages raised by the store into this form's message list.
        AddHandler FormStore.FS_FormStore.WriteMessage, AddressOf writeMessage


    End Sub

    Private Sub btSelectImportFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelectImportFilename.Click

        ' The textbox text is passed as the starting path. Whatever the helper returns is
        ' persisted and shown.
        importFilename = support.FileFunctions.getImportFilename(tbImportFilename.Text, "Load file", "XML")
        tbImportFilename.Text = importFilename
    End Sub

    Private Sub tbImportFilename_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbImportFilename.MouseDoubleClick
        importFilename = support.FileFunctions.getImportFilename(tbImportFilename.Text, "Load file", "XML")
        tbImportFilename.Text = importFilename
    End Sub

    ''' <summary>
    ''' Double-clicking the export box does the same as the export browse button.
    ''' </summary>
    Private Sub tbExportFilename_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbExportFilename.DoubleClick

        exportFilename = support.FileFunctions.getExportFilename(tbExportFilename.Text, "Select output filename", "XML")
        tbExportFilename.Text = exportFilename
    End Sub

    Private Sub btExportFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExportFilename.Click

        exportFilename = support.FileFunctions.getExportFilename(tbExportFilename.Text, "Select output filename", "XML")
        tbExportFilename.Text = exportFilename
    End Sub

    'old style FD are XML!
    Private Sub btImportFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImportFile.Click

        Try
            ' Guards against the case where the warning was declined and no store was created.
            If FormStore.FS_FormStore.RTFS Is Nothing Then Return
            'first remove items in RTFS which are previously loaded
            FormStore.FS_FormStore.RTFS.clear()
            importFilename = tbImportFilename.Text
            writeMessage("+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++")
            writeMessage("Starting to import from: " & importFilename)
            ' The loader returns a filename, and that value is persisted in place of the typed
            ' one.
            importFilename = FormStore.FS_FormStore.RTFS.LoadFDs(importFilename, False, "", True)
            writeMessage("End of import from: " & importFilename)
            writeMessage("---------------------------------------------------------------")


            If FormStore.FS_FormStore.RTFS.FDs() IsNot Nothing Then
                PririLia.velvivanLogger.write("Loaded " & FormStore.FS_FormStore.RTFS.FDs().Count & " Form definitions", PririLia.velvivanLogger.VELVIVANLogLevel.Information, "")
            End If

        Catch ex As Exception
            PririLia.velvivanLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub btExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExportFile.Click

        Try
            If FormStore.FS_FormStore.RTFS Is Nothing Then Return
            ' With nothing loaded there is nothing to export, so no file is written.
            If FormStore.FS_FormStore.RTFS.FDs().Count < 1 Then Return
            exportFilename = tbExportFilename.Text
            writeMessage("+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++")
            writeMessage("Starting to export from: " & exportFilename)
            'So export the active FDs
            exportFilename = FormStore.FS_FormStore.RTFS.SaveFormStore(exportFilename, "Export active form definitions to run time file", False, False)

            writeMessage("End of export from: " & exportFilename)
            writeMessage("---------------------------------------------------------------")
        Catch ex As Exception
            PririLia.velvivanLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Public and used as the store's message handler, so it receives both local and store
    ''' messages.
    ''' </summary>
    Public Sub writeMessage(ByVal pMessage As String)

        MessageWindow.Items.Add(pMessage)
    End Sub

    Private Sub btClearMessageWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClearMessageWindow.Click
        MessageWindow.Items.Clear()
    End Sub

    Private Sub btHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btHelp.Click
        Dim tHelp As New frmHelp
        tHelp.TopMost = True
        tHelp.Show()
    End Sub
End Class
