<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.pbPatch = New System.Windows.Forms.ProgressBar()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtXfirePath = New System.Windows.Forms.TextBox()
        Me.chkRGInstalled = New System.Windows.Forms.CheckBox()
        Me.btnRunPatch = New System.Windows.Forms.Button()
        Me.chkDX9Installed = New System.Windows.Forms.CheckBox()
        Me.btnRestartXfire = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pbPatch
        '
        Me.pbPatch.Location = New System.Drawing.Point(12, 113)
        Me.pbPatch.Name = "pbPatch"
        Me.pbPatch.Size = New System.Drawing.Size(407, 19)
        Me.pbPatch.TabIndex = 0
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(12, 135)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(407, 15)
        Me.lblMsg.TabIndex = 1
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Xfire Directory:"
        '
        'txtXfirePath
        '
        Me.txtXfirePath.Enabled = False
        Me.txtXfirePath.Location = New System.Drawing.Point(96, 12)
        Me.txtXfirePath.Name = "txtXfirePath"
        Me.txtXfirePath.ReadOnly = True
        Me.txtXfirePath.Size = New System.Drawing.Size(323, 20)
        Me.txtXfirePath.TabIndex = 3
        Me.txtXfirePath.TabStop = False
        '
        'chkRGInstalled
        '
        Me.chkRGInstalled.AutoSize = True
        Me.chkRGInstalled.Enabled = False
        Me.chkRGInstalled.Location = New System.Drawing.Point(96, 38)
        Me.chkRGInstalled.Name = "chkRGInstalled"
        Me.chkRGInstalled.Size = New System.Drawing.Size(123, 17)
        Me.chkRGInstalled.TabIndex = 1
        Me.chkRGInstalled.Text = "RenGuard Installed?"
        Me.chkRGInstalled.UseVisualStyleBackColor = True
        '
        'btnRunPatch
        '
        Me.btnRunPatch.Enabled = False
        Me.btnRunPatch.Location = New System.Drawing.Point(139, 81)
        Me.btnRunPatch.Name = "btnRunPatch"
        Me.btnRunPatch.Size = New System.Drawing.Size(157, 26)
        Me.btnRunPatch.TabIndex = 0
        Me.btnRunPatch.Text = "Run Patch"
        Me.btnRunPatch.UseVisualStyleBackColor = True
        '
        'chkDX9Installed
        '
        Me.chkDX9Installed.AutoSize = True
        Me.chkDX9Installed.Enabled = False
        Me.chkDX9Installed.Location = New System.Drawing.Point(96, 58)
        Me.chkDX9Installed.Name = "chkDX9Installed"
        Me.chkDX9Installed.Size = New System.Drawing.Size(186, 17)
        Me.chkDX9Installed.TabIndex = 2
        Me.chkDX9Installed.Text = "DirectX 9 for Renegade Installed?"
        Me.chkDX9Installed.UseVisualStyleBackColor = True
        '
        'btnRestartXfire
        '
        Me.btnRestartXfire.Enabled = False
        Me.btnRestartXfire.Location = New System.Drawing.Point(302, 81)
        Me.btnRestartXfire.Name = "btnRestartXfire"
        Me.btnRestartXfire.Size = New System.Drawing.Size(116, 25)
        Me.btnRestartXfire.TabIndex = 4
        Me.btnRestartXfire.Text = "Restart Xfire"
        Me.btnRestartXfire.UseVisualStyleBackColor = True
        Me.btnRestartXfire.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 159)
        Me.Controls.Add(Me.btnRestartXfire)
        Me.Controls.Add(Me.chkDX9Installed)
        Me.Controls.Add(Me.btnRunPatch)
        Me.Controls.Add(Me.chkRGInstalled)
        Me.Controls.Add(Me.txtXfirePath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.pbPatch)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Zaldetec Studios' Xfire Patcher (C&C Renegade)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbPatch As System.Windows.Forms.ProgressBar
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtXfirePath As System.Windows.Forms.TextBox
    Friend WithEvents chkRGInstalled As System.Windows.Forms.CheckBox
    Friend WithEvents btnRunPatch As System.Windows.Forms.Button
    Friend WithEvents chkDX9Installed As System.Windows.Forms.CheckBox
    Friend WithEvents btnRestartXfire As System.Windows.Forms.Button

End Class
