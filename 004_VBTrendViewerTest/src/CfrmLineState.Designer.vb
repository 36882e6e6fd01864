<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmLineState
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboIndex = New System.Windows.Forms.ComboBox
        Me.lblCount = New System.Windows.Forms.Label
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.cmdSetState = New System.Windows.Forms.Button
        Me.lblStyle = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.txtStyle = New System.Windows.Forms.TextBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.chkCurveColor = New System.Windows.Forms.CheckBox
        Me.lblColor = New System.Windows.Forms.Label
        Me.CmnColorDialog = New System.Windows.Forms.ColorDialog
        Me.SuspendLayout()
        '
        'cboIndex
        '
        Me.cboIndex.FormattingEnabled = True
        Me.cboIndex.Location = New System.Drawing.Point(12, 11)
        Me.cboIndex.Name = "cboIndex"
        Me.cboIndex.Size = New System.Drawing.Size(50, 21)
        Me.cboIndex.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(73, 15)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(35, 13)
        Me.lblCount.TabIndex = 1
        Me.lblCount.Text = "Count"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(114, 12)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(50, 20)
        Me.txtCount.TabIndex = 2
        '
        'cmdSetState
        '
        Me.cmdSetState.Location = New System.Drawing.Point(76, 47)
        Me.cmdSetState.Name = "cmdSetState"
        Me.cmdSetState.Size = New System.Drawing.Size(87, 21)
        Me.cmdSetState.TabIndex = 3
        Me.cmdSetState.Text = "SetState"
        Me.cmdSetState.UseVisualStyleBackColor = True
        '
        'lblStyle
        '
        Me.lblStyle.AutoSize = True
        Me.lblStyle.Location = New System.Drawing.Point(181, 12)
        Me.lblStyle.Name = "lblStyle"
        Me.lblStyle.Size = New System.Drawing.Size(30, 13)
        Me.lblStyle.TabIndex = 4
        Me.lblStyle.Text = "Style"
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(181, 41)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblWidth.TabIndex = 5
        Me.lblWidth.Text = "Width"
        '
        'txtStyle
        '
        Me.txtStyle.Location = New System.Drawing.Point(231, 12)
        Me.txtStyle.Name = "txtStyle"
        Me.txtStyle.Size = New System.Drawing.Size(50, 20)
        Me.txtStyle.TabIndex = 6
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(231, 38)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(50, 20)
        Me.txtWidth.TabIndex = 7
        '
        'chkCurveColor
        '
        Me.chkCurveColor.AutoSize = True
        Me.chkCurveColor.Location = New System.Drawing.Point(175, 73)
        Me.chkCurveColor.Name = "chkCurveColor"
        Me.chkCurveColor.Size = New System.Drawing.Size(105, 17)
        Me.chkCurveColor.TabIndex = 8
        Me.chkCurveColor.Text = "Only Curve Color"
        Me.chkCurveColor.UseVisualStyleBackColor = True
        '
        'lblColor
        '
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblColor.Location = New System.Drawing.Point(175, 97)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(104, 17)
        Me.lblColor.TabIndex = 9
        Me.lblColor.Text = "Color"
        '
        'CfrmLineState
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 123)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.chkCurveColor)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.txtStyle)
        Me.Controls.Add(Me.lblWidth)
        Me.Controls.Add(Me.lblStyle)
        Me.Controls.Add(Me.cmdSetState)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.cboIndex)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CfrmLineState"
        Me.Text = "LineState"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboIndex As System.Windows.Forms.ComboBox
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents cmdSetState As System.Windows.Forms.Button
    Friend WithEvents lblStyle As System.Windows.Forms.Label
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents txtStyle As System.Windows.Forms.TextBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents chkCurveColor As System.Windows.Forms.CheckBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents CmnColorDialog As System.Windows.Forms.ColorDialog
End Class
