Namespace support
    ''' <summary>
    ''' Asks the user for file names and checks that files are there.
    ''' </summary>
    Public Class FileFunctions

        ''' <summary>
        ''' File.Exists gives False rather than throwing for an empty or malformed name, so callers
        ''' can pass the text box contents as they are.
        ''' </summary>
        Public Shared Function checkFileExist(ByVal pFilename As String) As Boolean
            Return System.IO.File.Exists(pFilename)
        End Function

        Public Shared Function getImportFilename(ByVal pFilename As String, ByVal pTitle As String, ByVal pExtension As String) As String
            ' Open and Save share one routine, and the Using block disposes the dialog only after
            ' getFilename has returned its name.
            Using dialog As New OpenFileDialog
                Return getFilename(dialog, pFilename, pTitle, pExtension)
            End Using
        End Function

        Public Shared Function getExportFilename(ByVal pFilename As String, ByVal pTitle As String, ByVal pExtension As String) As String
            Using dialog As New SaveFileDialog
                Return getFilename(dialog, pFilename, pTitle, pExtension)
            End Using
        End Function

        ''' <summary>
        ''' Opens the dialog at pFilename, showing files with the extension. Cancel gives pFilename
        ''' back.
        ''' </summary>
        Private Shared Function getFilename(ByVal pDialog As FileDialog, ByVal pFilename As String, ByVal pTitle As String, ByVal pExtension As String) As String
            pDialog.Title = pTitle
            ' For pExtension "XML" the filter reads "XML files|*.xml", so the label keeps the
            ' caller's case while the pattern is lower case.
            pDialog.Filter = pExtension & " files|*." & pExtension.ToLower
            pDialog.DefaultExt = pExtension.ToLower
            ' An empty name is skipped because GetFullPath throws on it; a relative name is
            ' resolved against the current directory.
            If pFilename <> "" Then
                pDialog.InitialDirectory = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(pFilename))
                pDialog.FileName = System.IO.Path.GetFileName(pFilename)
            End If
            If pDialog.ShowDialog() = DialogResult.OK Then
                Return pDialog.FileName
            End If
            ' Cancel gives back the name passed in, so the caller sees no change.
            Return pFilename
        End Function

    End Class
End Namespace
