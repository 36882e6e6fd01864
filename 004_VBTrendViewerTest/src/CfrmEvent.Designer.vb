<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmEvent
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
        Me.GpbTest = New System.Windows.Forms.GroupBox
        Me.cmdReset = New System.Windows.Forms.Button
        Me.cmdPreDraw = New System.Windows.Forms.Button
        Me.cmdPostDraw = New System.Windows.Forms.Button
        Me.GpbTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'GpbTest
        '
        Me.GpbTest.Controls.Add(Me.cmdReset)
        Me.GpbTest.Controls.Add(Me.cmdPreDraw)
        Me.GpbTest.Controls.Add(Me.cmdPostDraw)
        Me.GpbTest.Location = New System.Drawing.Point(15, 12)
        Me.GpbTest.Name = "GpbTest"
        Me.GpbTest.Size = New System.Drawing.Size(173, 168)
        Me.GpbTest.TabIndex = 0
        Me.GpbTest.TabStop = False
        Me.GpbTest.Text = "Test"
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(17, 119)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(139, 28)
        Me.cmdReset.TabIndex = 2
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'cmdPreDraw
        '
        Me.cmdPreDraw.Location = New System.Drawing.Point(17, 53)
        Me.cmdPreDraw.Name = "cmdPreDraw"
        Me.cmdPreDraw.Size = New System.Drawing.Size(139, 28)
        Me.cmdPreDraw.TabIndex = 1
        Me.cmdPreDraw.Text = "PreDraw"
        Me.cmdPreDraw.UseVisualStyleBackColor = True
        '
        'cmdPostDraw
        '
        Me.cmdPostDraw.Location = New System.Drawing.Point(17, 19)
        Me.cmdPostDraw.Name = "cmdPostDraw"
        Me.cmdPostDraw.Size = New System.Drawing.Size(139, 28)
        Me.cmdPostDraw.TabIndex = 0
        Me.cmdPostDraw.Text = "PostDraw"
        Me.cmdPostDraw.UseVisualStyleBackColor = True
        '
        'CfrmEvent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(201, 192)
        Me.Controls.Add(Me.GpbTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CfrmEvent"
        Me.Text = "Event"
        Me.GpbTest.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GpbTest As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPostDraw As System.Windows.Forms.Button
    Friend WithEvents cmdPreDraw As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
End Class
