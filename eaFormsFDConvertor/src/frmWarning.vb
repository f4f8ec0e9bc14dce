''' <summary>
''' Startup risk warning shown modally by the main form; only the accept button returns OK,
''' recording acceptance and whether to skip the warning on later starts.
''' </summary>
Public Class frmWarning

    Private Sub frmWarning_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.rtbWarning.Rtf = My.Resources.Conversion_Warning
    End Sub

    Private Sub btNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNo.Click
        ' Closing without setting DialogResult makes ShowDialog return a non-OK result, so the
        ' main form stops its setup.
        Me.Close()
    End Sub

    Private Sub btAcceptRisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAcceptRisk.Click
        My.Settings.WarningAccepted = True
        ' The warning stays hidden on later starts only if this box was ticked.
        My.Settings.DoNotDisplayWarning = Me.chkDoNotShowAgain.Checked
        My.Settings.Save()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
