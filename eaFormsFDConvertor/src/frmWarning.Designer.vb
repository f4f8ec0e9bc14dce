<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWarning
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWarning))
        Me.rtbWarning = New System.Windows.Forms.RichTextBox
        Me.chkDoNotShowAgain = New System.Windows.Forms.CheckBox
        Me.btAcceptRisk = New System.Windows.Forms.Button
        Me.btNo = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rtbWarning
        '
        Me.rtbWarning.Location = New System.Drawing.Point(12, 12)
        Me.rtbWarning.Name = "rtbWarning"
        Me.rtbWarning.ReadOnly = True
        Me.rtbWarning.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbWarning.Size = New System.Drawing.Size(594, 288)
        Me.rtbWarning.TabIndex = 0
        Me.rtbWarning.Text = ""
        '
        'chkDoNotShowAgain
        '
        Me.chkDoNotShowAgain.AutoSize = True
        Me.chkDoNotShowAgain.ForeColor = System.Drawing.Color.Blue
        Me.chkDoNotShowAgain.Location = New System.Drawing.Point(12, 318)
        Me.chkDoNotShowAgain.Name = "chkDoNotShowAgain"
        Me.chkDoNotShowAgain.Size = New System.Drawing.Size(174, 17)
        Me.chkDoNotShowAgain.TabIndex = 1
        Me.chkDoNotShowAgain.Text = "Do not show this warning again"
        Me.chkDoNotShowAgain.UseVisualStyleBackColor = True
        '
        'btAcceptRisk
        '
        Me.btAcceptRisk.BackColor = System.Drawing.Color.Lime
        Me.btAcceptRisk.Location = New System.Drawing.Point(531, 312)
        Me.btAcceptRisk.Name = "btAcceptRisk"
        Me.btAcceptRisk.Size = New System.Drawing.Size(75, 23)
        Me.btAcceptRisk.TabIndex = 2
        Me.btAcceptRisk.Text = "Accept risk"
        Me.btAcceptRisk.UseVisualStyleBackColor = False
        '
        'btNo
        '
        Me.btNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btNo.Location = New System.Drawing.Point(450, 312)
        Me.btNo.Name = "btNo"
        Me.btNo.Size = New System.Drawing.Size(75, 23)
        Me.btNo.TabIndex = 3
        Me.btNo.Text = "Cancel"
        Me.btNo.UseVisualStyleBackColor = False
        '
        'frmWarning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(618, 361)
        Me.Controls.Add(Me.btNo)
        Me.Controls.Add(Me.btAcceptRisk)
        Me.Controls.Add(Me.chkDoNotShowAgain)
        Me.Controls.Add(Me.rtbWarning)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(634, 400)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(634, 400)
        Me.Name = "frmWarning"
        Me.Text = "**** WARNING  ****"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtbWarning As System.Windows.Forms.RichTextBox
    Friend WithEvents chkDoNotShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents btAcceptRisk As System.Windows.Forms.Button
    Friend WithEvents btNo As System.Windows.Forms.Button
End Class
