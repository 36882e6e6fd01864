Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TrendViewer1 As TrendViewer3.Net20.TrendViewer
    Friend WithEvents Edit As System.Windows.Forms.TextBox
    Friend WithEvents SetTagButton As System.Windows.Forms.Button
    Friend WithEvents ClearTagButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Edit = New System.Windows.Forms.TextBox
        Me.SetTagButton = New System.Windows.Forms.Button
        Me.ClearTagButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.TrendViewer1 = New TrendViewer3.Net20.TrendViewer
        Me.SuspendLayout()
        '
        'Edit
        '
        Me.Edit.Location = New System.Drawing.Point(16, 288)
        Me.Edit.Name = "Edit"
        Me.Edit.Size = New System.Drawing.Size(88, 20)
        Me.Edit.TabIndex = 1
        '
        'SetTagButton
        '
        Me.SetTagButton.Location = New System.Drawing.Point(136, 288)
        Me.SetTagButton.Name = "SetTagButton"
        Me.SetTagButton.Size = New System.Drawing.Size(104, 24)
        Me.SetTagButton.TabIndex = 2
        Me.SetTagButton.Text = "Set Tag"
        '
        'ClearTagButton
        '
        Me.ClearTagButton.Location = New System.Drawing.Point(264, 288)
        Me.ClearTagButton.Name = "ClearTagButton"
        Me.ClearTagButton.Size = New System.Drawing.Size(104, 24)
        Me.ClearTagButton.TabIndex = 3
        Me.ClearTagButton.Text = "Clear Tag"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(472, 288)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(64, 24)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        '
        'TrendViewer1
        '
        Me.TrendViewer1.AutoScaleGrid = True
        Me.TrendViewer1.AutoScaleVisibility = False
        Me.TrendViewer1.CurveButtons = CType(0, TrendViewer3.Net20.enumCurveButtons)
        Me.TrendViewer1.Curves = 10
        Me.TrendViewer1.DataWindows = True
        Me.TrendViewer1.DockingScales = False
        Me.TrendViewer1.FixedFont = False
        Me.TrendViewer1.FontScaleFactor = 1.0R
        Me.TrendViewer1.HorizontalScText = False
        Me.TrendViewer1.HorizontalScTextAlign = 0
        Me.TrendViewer1.Interactive = True
        Me.TrendViewer1.Location = New System.Drawing.Point(12, 12)
        Me.TrendViewer1.LockUpdate = False
        Me.TrendViewer1.Name = "TrendViewer1"
        Me.TrendViewer1.OptimizePerformance = False
        Me.TrendViewer1.Orientation = CType(0, Short)
        Me.TrendViewer1.OvBarsBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TrendViewer1.OvBarsRangeColor = System.Drawing.SystemColors.ButtonFace
        Me.TrendViewer1.OverviewBars = True
        Me.TrendViewer1.ReleaseKey = False
        Me.TrendViewer1.Rotated = False
        Me.TrendViewer1.ScaleLegends = True
        Me.TrendViewer1.ScaleSizeButton = True
        Me.TrendViewer1.ScaleWidthFactor = 1.0R
        Me.TrendViewer1.Size = New System.Drawing.Size(520, 270)
        Me.TrendViewer1.StripChartsStyle = CType(0, TrendViewer3.Net20.enumStripChartsStyle)
        Me.TrendViewer1.TabIndex = 5
        Me.TrendViewer1.TrendAuxLinesCount = CType(3, Short)
        Me.TrendViewer1.TrendAuxLinesStart = CType(25, Short)
        Me.TrendViewer1.TrendAuxLinesStep = CType(25, Short)
        Me.TrendViewer1.TrendBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TrendViewer1.TrendPicture = Nothing
        Me.TrendViewer1.YScales = 10
        Me.TrendViewer1.Zoom = CType(0, TrendViewer3.Net20.enumTrendZoom)
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 317)
        Me.Controls.Add(Me.TrendViewer1)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.ClearTagButton)
        Me.Controls.Add(Me.SetTagButton)
        Me.Controls.Add(Me.Edit)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
