<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmXScale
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
        Me.cboXScale = New System.Windows.Forms.ComboBox
        Me.cmdCapture = New System.Windows.Forms.Button
        Me.lblStatic0 = New System.Windows.Forms.Label
        Me.lblStatic1 = New System.Windows.Forms.Label
        Me.lblStatic2 = New System.Windows.Forms.Label
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.txtXDataMin = New System.Windows.Forms.TextBox
        Me.txtXDataMax = New System.Windows.Forms.TextBox
        Me.txtXCurMin = New System.Windows.Forms.TextBox
        Me.txtXCurMax = New System.Windows.Forms.TextBox
        Me.txtXMin = New System.Windows.Forms.TextBox
        Me.txtXMax = New System.Windows.Forms.TextBox
        Me.cmdGet = New System.Windows.Forms.Button
        Me.cmdSet = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cboXScale
        '
        Me.cboXScale.FormattingEnabled = True
        Me.cboXScale.Items.AddRange(New Object() {"XScale1", "XScale2"})
        Me.cboXScale.Location = New System.Drawing.Point(5, 7)
        Me.cboXScale.Name = "cboXScale"
        Me.cboXScale.Size = New System.Drawing.Size(89, 21)
        Me.cboXScale.TabIndex = 0
        Me.cboXScale.Text = "XScale1"
        '
        'cmdCapture
        '
        Me.cmdCapture.Location = New System.Drawing.Point(5, 41)
        Me.cmdCapture.Name = "cmdCapture"
        Me.cmdCapture.Size = New System.Drawing.Size(88, 22)
        Me.cmdCapture.TabIndex = 1
        Me.cmdCapture.Text = "Capture"
        Me.cmdCapture.UseVisualStyleBackColor = True
        '
        'lblStatic0
        '
        Me.lblStatic0.AutoSize = True
        Me.lblStatic0.Location = New System.Drawing.Point(114, 11)
        Me.lblStatic0.Name = "lblStatic0"
        Me.lblStatic0.Size = New System.Drawing.Size(40, 13)
        Me.lblStatic0.TabIndex = 2
        Me.lblStatic0.Text = "X-Data"
        '
        'lblStatic1
        '
        Me.lblStatic1.AutoSize = True
        Me.lblStatic1.Location = New System.Drawing.Point(114, 35)
        Me.lblStatic1.Name = "lblStatic1"
        Me.lblStatic1.Size = New System.Drawing.Size(51, 13)
        Me.lblStatic1.TabIndex = 3
        Me.lblStatic1.Text = "X-Current"
        '
        'lblStatic2
        '
        Me.lblStatic2.AutoSize = True
        Me.lblStatic2.Location = New System.Drawing.Point(114, 61)
        Me.lblStatic2.Name = "lblStatic2"
        Me.lblStatic2.Size = New System.Drawing.Size(49, 13)
        Me.lblStatic2.TabIndex = 4
        Me.lblStatic2.Text = "Min/Max"
        '
        'chkEnable
        '
        Me.chkEnable.AutoSize = True
        Me.chkEnable.Location = New System.Drawing.Point(115, 88)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(42, 17)
        Me.chkEnable.TabIndex = 5
        Me.chkEnable.Text = "Set"
        Me.chkEnable.UseVisualStyleBackColor = True
        '
        'txtXDataMin
        '
        Me.txtXDataMin.Enabled = False
        Me.txtXDataMin.Location = New System.Drawing.Point(186, 8)
        Me.txtXDataMin.Name = "txtXDataMin"
        Me.txtXDataMin.Size = New System.Drawing.Size(120, 20)
        Me.txtXDataMin.TabIndex = 6
        '
        'txtXDataMax
        '
        Me.txtXDataMax.Enabled = False
        Me.txtXDataMax.Location = New System.Drawing.Point(312, 7)
        Me.txtXDataMax.Name = "txtXDataMax"
        Me.txtXDataMax.Size = New System.Drawing.Size(120, 20)
        Me.txtXDataMax.TabIndex = 7
        '
        'txtXCurMin
        '
        Me.txtXCurMin.Enabled = False
        Me.txtXCurMin.Location = New System.Drawing.Point(186, 33)
        Me.txtXCurMin.Name = "txtXCurMin"
        Me.txtXCurMin.Size = New System.Drawing.Size(120, 20)
        Me.txtXCurMin.TabIndex = 8
        '
        'txtXCurMax
        '
        Me.txtXCurMax.Enabled = False
        Me.txtXCurMax.Location = New System.Drawing.Point(312, 33)
        Me.txtXCurMax.Name = "txtXCurMax"
        Me.txtXCurMax.Size = New System.Drawing.Size(120, 20)
        Me.txtXCurMax.TabIndex = 9
        '
        'txtXMin
        '
        Me.txtXMin.Location = New System.Drawing.Point(186, 57)
        Me.txtXMin.Name = "txtXMin"
        Me.txtXMin.Size = New System.Drawing.Size(120, 20)
        Me.txtXMin.TabIndex = 10
        '
        'txtXMax
        '
        Me.txtXMax.Location = New System.Drawing.Point(312, 59)
        Me.txtXMax.Name = "txtXMax"
        Me.txtXMax.Size = New System.Drawing.Size(120, 20)
        Me.txtXMax.TabIndex = 11
        '
        'cmdGet
        '
        Me.cmdGet.Location = New System.Drawing.Point(196, 87)
        Me.cmdGet.Name = "cmdGet"
        Me.cmdGet.Size = New System.Drawing.Size(99, 26)
        Me.cmdGet.TabIndex = 12
        Me.cmdGet.Text = "Get"
        Me.cmdGet.UseVisualStyleBackColor = True
        '
        'cmdSet
        '
        Me.cmdSet.Enabled = False
        Me.cmdSet.Location = New System.Drawing.Point(322, 87)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(99, 26)
        Me.cmdSet.TabIndex = 13
        Me.cmdSet.Text = "Set"
        Me.cmdSet.UseVisualStyleBackColor = True
        '
        'CfrmXScale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 125)
        Me.Controls.Add(Me.cmdSet)
        Me.Controls.Add(Me.cmdGet)
        Me.Controls.Add(Me.txtXMax)
        Me.Controls.Add(Me.txtXMin)
        Me.Controls.Add(Me.txtXCurMax)
        Me.Controls.Add(Me.txtXCurMin)
        Me.Controls.Add(Me.txtXDataMax)
        Me.Controls.Add(Me.txtXDataMin)
        Me.Controls.Add(Me.chkEnable)
        Me.Controls.Add(Me.lblStatic2)
        Me.Controls.Add(Me.lblStatic1)
        Me.Controls.Add(Me.lblStatic0)
        Me.Controls.Add(Me.cmdCapture)
        Me.Controls.Add(Me.cboXScale)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CfrmXScale"
        Me.Text = "XScale"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboXScale As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCapture As System.Windows.Forms.Button
    Friend WithEvents lblStatic0 As System.Windows.Forms.Label
    Friend WithEvents lblStatic1 As System.Windows.Forms.Label
    Friend WithEvents lblStatic2 As System.Windows.Forms.Label
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents txtXDataMin As System.Windows.Forms.TextBox
    Friend WithEvents txtXDataMax As System.Windows.Forms.TextBox
    Friend WithEvents txtXCurMin As System.Windows.Forms.TextBox
    Friend WithEvents txtXCurMax As System.Windows.Forms.TextBox
    Friend WithEvents txtXMin As System.Windows.Forms.TextBox
    Friend WithEvents txtXMax As System.Windows.Forms.TextBox
    Friend WithEvents cmdGet As System.Windows.Forms.Button
    Friend WithEvents cmdSet As System.Windows.Forms.Button
End Class
