<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmSnapShot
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
        Me.pctrSnapShot = New System.Windows.Forms.PictureBox
        CType(Me.pctrSnapShot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pctrSnapShot
        '
        Me.pctrSnapShot.ErrorImage = Nothing
        Me.pctrSnapShot.Location = New System.Drawing.Point(9, 10)
        Me.pctrSnapShot.Name = "pctrSnapShot"
        Me.pctrSnapShot.Size = New System.Drawing.Size(463, 275)
        Me.pctrSnapShot.TabIndex = 0
        Me.pctrSnapShot.TabStop = False
        '
        'CfrmSnapShot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 297)
        Me.Controls.Add(Me.pctrSnapShot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CfrmSnapShot"
        Me.Text = "SnapShot"
        CType(Me.pctrSnapShot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pctrSnapShot As System.Windows.Forms.PictureBox
End Class
