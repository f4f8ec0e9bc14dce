<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelp
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbHelp = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'tbHelp
        '
        Me.tbHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbHelp.Multiline = True
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.ReadOnly = True
        Me.tbHelp.TabIndex = 0
        Me.tbHelp.Lines = New String() {
            "Converting form definitions from the old format to the new format:",
            "",
            "1. Select import file name (or double click the Import filename box) and choose the file of form definitions in the old XML format.",
            "2. Import Form Definitions reads that file. The message window lists each form imported and the numbers of forms and controls.",
            "3. Select export file name (or double click the Output filename box) and choose the file to write.",
            "4. Export Form Definitions in new format writes every imported form to that file. An existing file of that name is first kept as a .bak file in its folder.",
            "5. Clear message window empties the message window."}
        '
        'frmHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 220)
        Me.Controls.Add(Me.tbHelp)
        Me.Name = "frmHelp"
        Me.Text = "eaForms FD file convertor help"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbHelp As System.Windows.Forms.TextBox
End Class
