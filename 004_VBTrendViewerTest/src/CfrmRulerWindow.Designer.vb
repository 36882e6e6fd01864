<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmRulerWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Ctl_LegendWnd1 = New LegendWnd.ctl_LegendWnd
        Me.SuspendLayout()
        '
        'Ctl_LegendWnd1
        '
        Me.Ctl_LegendWnd1.Dispatch = Nothing
        Me.Ctl_LegendWnd1.Location = New System.Drawing.Point(1, 1)
        Me.Ctl_LegendWnd1.Name = "Ctl_LegendWnd1"
        Me.Ctl_LegendWnd1.Size = New System.Drawing.Size(437, 200)
        Me.Ctl_LegendWnd1.TabIndex = 0
        '
        'CfrmRulerWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(276, 160)
        Me.Controls.Add(Me.Ctl_LegendWnd1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CfrmRulerWindow"
        Me.Text = "RulerWindow"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Ctl_LegendWnd1 As LegendWnd.ctl_LegendWnd
End Class
