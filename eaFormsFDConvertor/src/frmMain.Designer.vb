<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbImportFilename = New System.Windows.Forms.TextBox
        Me.btImportFile = New System.Windows.Forms.Button
        Me.btExportFile = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbExportFilename = New System.Windows.Forms.TextBox
        Me.btSelectImportFilename = New System.Windows.Forms.Button
        Me.btExportFilename = New System.Windows.Forms.Button
        Me.MessageWindow = New System.Windows.Forms.ListBox
        Me.btClearMessageWindow = New System.Windows.Forms.Button
        Me.btHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Import filename"
        '
        'tbImportFilename
        '
        Me.tbImportFilename.Location = New System.Drawing.Point(143, 35)
        Me.tbImportFilename.Name = "tbImportFilename"
        Me.tbImportFilename.Size = New System.Drawing.Size(755, 20)
        Me.tbImportFilename.TabIndex = 1
        '
        'btImportFile
        '
        Me.btImportFile.Location = New System.Drawing.Point(679, 60)
        Me.btImportFile.Name = "btImportFile"
        Me.btImportFile.Size = New System.Drawing.Size(219, 29)
        Me.btImportFile.TabIndex = 2
        Me.btImportFile.Text = "Import Form Definitions"
        Me.btImportFile.UseVisualStyleBackColor = True
        '
        'btExportFile
        '
        Me.btExportFile.Location = New System.Drawing.Point(679, 119)
        Me.btExportFile.Name = "btExportFile"
        Me.btExportFile.Size = New System.Drawing.Size(219, 29)
        Me.btExportFile.TabIndex = 3
        Me.btExportFile.Text = "Export Form Definitions in new format"
        Me.btExportFile.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Output filename"
        '
        'tbExportFilename
        '
        Me.tbExportFilename.Location = New System.Drawing.Point(143, 94)
        Me.tbExportFilename.Name = "tbExportFilename"
        Me.tbExportFilename.Size = New System.Drawing.Size(755, 20)
        Me.tbExportFilename.TabIndex = 5
        '
        'btSelectImportFilename
        '
        Me.btSelectImportFilename.Location = New System.Drawing.Point(143, 60)
        Me.btSelectImportFilename.Name = "btSelectImportFilename"
        Me.btSelectImportFilename.Size = New System.Drawing.Size(196, 23)
        Me.btSelectImportFilename.TabIndex = 6
        Me.btSelectImportFilename.Text = "Select import file name"
        Me.btSelectImportFilename.UseVisualStyleBackColor = True
        '
        'btExportFilename
        '
        Me.btExportFilename.Location = New System.Drawing.Point(143, 121)
        Me.btExportFilename.Name = "btExportFilename"
        Me.btExportFilename.Size = New System.Drawing.Size(196, 23)
        Me.btExportFilename.TabIndex = 7
        Me.btExportFilename.Text = "Select export file name"
        Me.btExportFilename.UseVisualStyleBackColor = True
        '
        'MessageWindow
        '
        Me.MessageWindow.FormattingEnabled = True
        Me.MessageWindow.Location = New System.Drawing.Point(143, 172)
        Me.MessageWindow.Name = "MessageWindow"
        Me.MessageWindow.Size = New System.Drawing.Size(755, 277)
        Me.MessageWindow.TabIndex = 8
        '
        'btClearMessageWindow
        '
        Me.btClearMessageWindow.Location = New System.Drawing.Point(12, 172)
        Me.btClearMessageWindow.Name = "btClearMessageWindow"
        Me.btClearMessageWindow.Size = New System.Drawing.Size(118, 46)
        Me.btClearMessageWindow.TabIndex = 9
        Me.btClearMessageWindow.Text = "Clear message window"
        Me.btClearMessageWindow.UseVisualStyleBackColor = True
        '
        'btHelp
        '
        Me.btHelp.Location = New System.Drawing.Point(12, 426)
        Me.btHelp.Name = "btHelp"
        Me.btHelp.Size = New System.Drawing.Size(118, 23)
        Me.btHelp.TabIndex = 10
        Me.btHelp.Text = "Help"
        Me.btHelp.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(934, 461)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btClearMessageWindow)
        Me.Controls.Add(Me.MessageWindow)
        Me.Controls.Add(Me.btExportFilename)
        Me.Controls.Add(Me.btSelectImportFilename)
        Me.Controls.Add(Me.tbExportFilename)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btExportFile)
        Me.Controls.Add(Me.btImportFile)
        Me.Controls.Add(Me.tbImportFilename)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(950, 500)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(950, 250)
        Me.Name = "frmMain"
        Me.Text = "eaForms FD file convertor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbImportFilename As System.Windows.Forms.TextBox
    Friend WithEvents btImportFile As System.Windows.Forms.Button
    Friend WithEvents btExportFile As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbExportFilename As System.Windows.Forms.TextBox
    Friend WithEvents btSelectImportFilename As System.Windows.Forms.Button
    Friend WithEvents btExportFilename As System.Windows.Forms.Button
    Friend WithEvents MessageWindow As System.Windows.Forms.ListBox
    Friend WithEvents btClearMessageWindow As System.Windows.Forms.Button
    Friend WithEvents btHelp As System.Windows.Forms.Button
End Class
