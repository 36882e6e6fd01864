<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmYScale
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
        Me.cmdCapture = New System.Windows.Forms.Button()
        Me.cboYScale = New System.Windows.Forms.ComboBox()
        Me.chkEnable = New System.Windows.Forms.CheckBox()
        Me.lblStatic2 = New System.Windows.Forms.Label()
        Me.lblStatic1 = New System.Windows.Forms.Label()
        Me.lblStatic0 = New System.Windows.Forms.Label()
        Me.cmdGet = New System.Windows.Forms.Button()
        Me.txtYMin = New System.Windows.Forms.TextBox()
        Me.txtYCurMin = New System.Windows.Forms.TextBox()
        Me.txtYDataMin = New System.Windows.Forms.TextBox()
        Me.cmdSet = New System.Windows.Forms.Button()
        Me.txtYMax = New System.Windows.Forms.TextBox()
        Me.txtYCurMax = New System.Windows.Forms.TextBox()
        Me.txtYDataMax = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmdCapture
        '
        Me.cmdCapture.Location = New System.Drawing.Point(12, 37)
        Me.cmdCapture.Name = "cmdCapture"
        Me.cmdCapture.Size = New System.Drawing.Size(88, 22)
        Me.cmdCapture.TabIndex = 3
        Me.cmdCapture.Text = "Capture"
        Me.cmdCapture.UseVisualStyleBackColor = True
        '
        'cboYScale
        '
        Me.cboYScale.FormattingEnabled = True
        Me.cboYScale.Items.AddRange(New Object() {"YScale1", "YScale2", "YScale3", "YScale4", "YScale5", "YScale6"})
        Me.cboYScale.Location = New System.Drawing.Point(12, 3)
        Me.cboYScale.Name = "cboYScale"
        Me.cboYScale.Size = New System.Drawing.Size(89, 21)
        Me.cboYScale.TabIndex = 2
        Me.cboYScale.Text = "YScale1"
        '
        'chkEnable
        '
        Me.chkEnable.AutoSize = True
        Me.chkEnable.Location = New System.Drawing.Point(127, 88)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(42, 17)
        Me.chkEnable.TabIndex = 9
        Me.chkEnable.Text = "Set"
        Me.chkEnable.UseVisualStyleBackColor = True
        '
        'lblStatic2
        '
        Me.lblStatic2.AutoSize = True
        Me.lblStatic2.Location = New System.Drawing.Point(126, 61)
        Me.lblStatic2.Name = "lblStatic2"
        Me.lblStatic2.Size = New System.Drawing.Size(49, 13)
        Me.lblStatic2.TabIndex = 8
        Me.lblStatic2.Text = "Min/Max"
        '
        'lblStatic1
        '
        Me.lblStatic1.AutoSize = True
        Me.lblStatic1.Location = New System.Drawing.Point(126, 35)
        Me.lblStatic1.Name = "lblStatic1"
        Me.lblStatic1.Size = New System.Drawing.Size(51, 13)
        Me.lblStatic1.TabIndex = 7
        Me.lblStatic1.Text = "Y-Current"
        '
        'lblStatic0
        '
        Me.lblStatic0.AutoSize = True
        Me.lblStatic0.Location = New System.Drawing.Point(126, 11)
        Me.lblStatic0.Name = "lblStatic0"
        Me.lblStatic0.Size = New System.Drawing.Size(40, 13)
        Me.lblStatic0.TabIndex = 6
        Me.lblStatic0.Text = "Y-Data"
        '
        'cmdGet
        '
        Me.cmdGet.Location = New System.Drawing.Point(199, 89)
        Me.cmdGet.Name = "cmdGet"
        Me.cmdGet.Size = New System.Drawing.Size(99, 26)
        Me.cmdGet.TabIndex = 16
        Me.cmdGet.Text = "Get"
        Me.cmdGet.UseVisualStyleBackColor = True
        '
        'txtYMin
        '
        Me.txtYMin.Location = New System.Drawing.Point(199, 57)
        Me.txtYMin.Name = "txtYMin"
        Me.txtYMin.Size = New System.Drawing.Size(99, 20)
        Me.txtYMin.TabIndex = 15
        '
        'txtYCurMin
        '
        Me.txtYCurMin.Enabled = False
        Me.txtYCurMin.Location = New System.Drawing.Point(199, 33)
        Me.txtYCurMin.Name = "txtYCurMin"
        Me.txtYCurMin.Size = New System.Drawing.Size(99, 20)
        Me.txtYCurMin.TabIndex = 14
        '
        'txtYDataMin
        '
        Me.txtYDataMin.Enabled = False
        Me.txtYDataMin.Location = New System.Drawing.Point(199, 8)
        Me.txtYDataMin.Name = "txtYDataMin"
        Me.txtYDataMin.Size = New System.Drawing.Size(99, 20)
        Me.txtYDataMin.TabIndex = 13
        '
        'cmdSet
        '
        Me.cmdSet.Enabled = False
        Me.cmdSet.Location = New System.Drawing.Point(307, 90)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(99, 26)
        Me.cmdSet.TabIndex = 20
        Me.cmdSet.Text = "Set"
        Me.cmdSet.UseVisualStyleBackColor = True
        '
        'txtYMax
        '
        Me.txtYMax.Location = New System.Drawing.Point(307, 58)
        Me.txtYMax.Name = "txtYMax"
        Me.txtYMax.Size = New System.Drawing.Size(99, 20)
        Me.txtYMax.TabIndex = 19
        '
        'txtYCurMax
        '
        Me.txtYCurMax.Enabled = False
        Me.txtYCurMax.Location = New System.Drawing.Point(307, 34)
        Me.txtYCurMax.Name = "txtYCurMax"
        Me.txtYCurMax.Size = New System.Drawing.Size(99, 20)
        Me.txtYCurMax.TabIndex = 18
        '
        'txtYDataMax
        '
        Me.txtYDataMax.Enabled = False
        Me.txtYDataMax.Location = New System.Drawing.Point(307, 8)
        Me.txtYDataMax.Name = "txtYDataMax"
        Me.txtYDataMax.Size = New System.Drawing.Size(99, 20)
        Me.txtYDataMax.TabIndex = 17
        '
        'CfrmYScale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(418, 125)
        Me.Controls.Add(Me.cmdSet)
        Me.Controls.Add(Me.txtYMax)
        Me.Controls.Add(Me.txtYCurMax)
        Me.Controls.Add(Me.txtYDataMax)
        Me.Controls.Add(Me.cmdGet)
        Me.Controls.Add(Me.txtYMin)
        Me.Controls.Add(Me.txtYCurMin)
        Me.Controls.Add(Me.txtYDataMin)
        Me.Controls.Add(Me.chkEnable)
        Me.Controls.Add(Me.lblStatic2)
        Me.Controls.Add(Me.lblStatic1)
        Me.Controls.Add(Me.lblStatic0)
        Me.Controls.Add(Me.cmdCapture)
        Me.Controls.Add(Me.cboYScale)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CfrmYScale"
        Me.Text = "YScale"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCapture As System.Windows.Forms.Button
    Friend WithEvents cboYScale As System.Windows.Forms.ComboBox
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatic2 As System.Windows.Forms.Label
    Friend WithEvents lblStatic1 As System.Windows.Forms.Label
    Friend WithEvents lblStatic0 As System.Windows.Forms.Label
    Friend WithEvents cmdGet As System.Windows.Forms.Button
    Friend WithEvents txtYMin As System.Windows.Forms.TextBox
    Friend WithEvents txtYCurMin As System.Windows.Forms.TextBox
    Friend WithEvents txtYDataMin As System.Windows.Forms.TextBox
    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents txtYMax As System.Windows.Forms.TextBox
    Friend WithEvents txtYCurMax As System.Windows.Forms.TextBox
    Friend WithEvents txtYDataMax As System.Windows.Forms.TextBox
End Class
