<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmMainNew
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
        Me.components = New System.ComponentModel.Container()
        Me.chkAddValue = New System.Windows.Forms.CheckBox()
        Me.cboTrendCursor = New System.Windows.Forms.ComboBox()
        Me.cmdSnapShot = New System.Windows.Forms.Button()
        Me.cmdLockUpdate = New System.Windows.Forms.Button()
        Me.cmdInteractive = New System.Windows.Forms.Button()
        Me.cmdReleaseKey = New System.Windows.Forms.Button()
        Me.cmdPrintTrend = New System.Windows.Forms.Button()
        Me.cmdTimer = New System.Windows.Forms.Button()
        Me.cmdEvents = New System.Windows.Forms.Button()
        Me.cmdOutput = New System.Windows.Forms.Button()
        Me.cmdYScale = New System.Windows.Forms.Button()
        Me.cmdXScale = New System.Windows.Forms.Button()
        Me.cmdCurve = New System.Windows.Forms.Button()
        Me.cmdProperties = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.PropPageImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdRulerWindow = New System.Windows.Forms.Button()
        Me.cmdTrendPicture = New System.Windows.Forms.Button()
        Me.TrendViewer1 = New TrendViewer3.Net20.TrendViewer()
        Me.SuspendLayout()
        '
        'chkAddValue
        '
        Me.chkAddValue.AutoSize = True
        Me.chkAddValue.Checked = True
        Me.chkAddValue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddValue.Location = New System.Drawing.Point(663, 174)
        Me.chkAddValue.Name = "chkAddValue"
        Me.chkAddValue.Size = New System.Drawing.Size(72, 17)
        Me.chkAddValue.TabIndex = 28
        Me.chkAddValue.Text = "AddValue"
        Me.chkAddValue.UseVisualStyleBackColor = True
        Me.chkAddValue.Visible = False
        '
        'cboTrendCursor
        '
        Me.cboTrendCursor.FormattingEnabled = True
        Me.cboTrendCursor.Location = New System.Drawing.Point(661, 411)
        Me.cboTrendCursor.Name = "cboTrendCursor"
        Me.cboTrendCursor.Size = New System.Drawing.Size(140, 21)
        Me.cboTrendCursor.TabIndex = 27
        Me.cboTrendCursor.Visible = False
        '
        'cmdSnapShot
        '
        Me.cmdSnapShot.Location = New System.Drawing.Point(660, 385)
        Me.cmdSnapShot.Name = "cmdSnapShot"
        Me.cmdSnapShot.Size = New System.Drawing.Size(145, 20)
        Me.cmdSnapShot.TabIndex = 26
        Me.cmdSnapShot.Text = "SnapShot"
        Me.cmdSnapShot.UseVisualStyleBackColor = True
        Me.cmdSnapShot.Visible = False
        '
        'cmdLockUpdate
        '
        Me.cmdLockUpdate.Location = New System.Drawing.Point(660, 359)
        Me.cmdLockUpdate.Name = "cmdLockUpdate"
        Me.cmdLockUpdate.Size = New System.Drawing.Size(145, 20)
        Me.cmdLockUpdate.TabIndex = 25
        Me.cmdLockUpdate.Text = "LockUpdate"
        Me.cmdLockUpdate.UseVisualStyleBackColor = True
        Me.cmdLockUpdate.Visible = False
        '
        'cmdInteractive
        '
        Me.cmdInteractive.Location = New System.Drawing.Point(660, 333)
        Me.cmdInteractive.Name = "cmdInteractive"
        Me.cmdInteractive.Size = New System.Drawing.Size(145, 20)
        Me.cmdInteractive.TabIndex = 24
        Me.cmdInteractive.Text = "Interactive"
        Me.cmdInteractive.UseVisualStyleBackColor = True
        Me.cmdInteractive.Visible = False
        '
        'cmdReleaseKey
        '
        Me.cmdReleaseKey.Location = New System.Drawing.Point(660, 307)
        Me.cmdReleaseKey.Name = "cmdReleaseKey"
        Me.cmdReleaseKey.Size = New System.Drawing.Size(145, 20)
        Me.cmdReleaseKey.TabIndex = 23
        Me.cmdReleaseKey.Text = "ReleaseKey"
        Me.cmdReleaseKey.UseVisualStyleBackColor = True
        Me.cmdReleaseKey.Visible = False
        '
        'cmdPrintTrend
        '
        Me.cmdPrintTrend.Location = New System.Drawing.Point(661, 225)
        Me.cmdPrintTrend.Name = "cmdPrintTrend"
        Me.cmdPrintTrend.Size = New System.Drawing.Size(145, 20)
        Me.cmdPrintTrend.TabIndex = 22
        Me.cmdPrintTrend.Text = "PrintTrend"
        Me.cmdPrintTrend.UseVisualStyleBackColor = True
        '
        'cmdTimer
        '
        Me.cmdTimer.Location = New System.Drawing.Point(661, 199)
        Me.cmdTimer.Name = "cmdTimer"
        Me.cmdTimer.Size = New System.Drawing.Size(145, 20)
        Me.cmdTimer.TabIndex = 21
        Me.cmdTimer.Text = "Timer"
        Me.cmdTimer.UseVisualStyleBackColor = True
        '
        'cmdEvents
        '
        Me.cmdEvents.Location = New System.Drawing.Point(661, 144)
        Me.cmdEvents.Name = "cmdEvents"
        Me.cmdEvents.Size = New System.Drawing.Size(145, 20)
        Me.cmdEvents.TabIndex = 20
        Me.cmdEvents.Text = "Post/PreDraw"
        Me.cmdEvents.UseVisualStyleBackColor = True
        Me.cmdEvents.Visible = False
        '
        'cmdOutput
        '
        Me.cmdOutput.Location = New System.Drawing.Point(661, 118)
        Me.cmdOutput.Name = "cmdOutput"
        Me.cmdOutput.Size = New System.Drawing.Size(145, 20)
        Me.cmdOutput.TabIndex = 19
        Me.cmdOutput.Text = "Output"
        Me.cmdOutput.UseVisualStyleBackColor = True
        Me.cmdOutput.Visible = False
        '
        'cmdYScale
        '
        Me.cmdYScale.Location = New System.Drawing.Point(661, 92)
        Me.cmdYScale.Name = "cmdYScale"
        Me.cmdYScale.Size = New System.Drawing.Size(145, 20)
        Me.cmdYScale.TabIndex = 18
        Me.cmdYScale.Text = "YScale"
        Me.cmdYScale.UseVisualStyleBackColor = True
        '
        'cmdXScale
        '
        Me.cmdXScale.Location = New System.Drawing.Point(661, 66)
        Me.cmdXScale.Name = "cmdXScale"
        Me.cmdXScale.Size = New System.Drawing.Size(145, 20)
        Me.cmdXScale.TabIndex = 17
        Me.cmdXScale.Text = "XScale"
        Me.cmdXScale.UseVisualStyleBackColor = True
        '
        'cmdCurve
        '
        Me.cmdCurve.Location = New System.Drawing.Point(661, 40)
        Me.cmdCurve.Name = "cmdCurve"
        Me.cmdCurve.Size = New System.Drawing.Size(145, 20)
        Me.cmdCurve.TabIndex = 16
        Me.cmdCurve.Text = "Curve"
        Me.cmdCurve.UseVisualStyleBackColor = True
        '
        'cmdProperties
        '
        Me.cmdProperties.Location = New System.Drawing.Point(661, 14)
        Me.cmdProperties.Name = "cmdProperties"
        Me.cmdProperties.Size = New System.Drawing.Size(145, 20)
        Me.cmdProperties.TabIndex = 15
        Me.cmdProperties.Text = "Properties"
        Me.cmdProperties.UseVisualStyleBackColor = True
        '
        'PropPageImageList
        '
        Me.PropPageImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.PropPageImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.PropPageImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdRulerWindow
        '
        Me.cmdRulerWindow.Location = New System.Drawing.Point(662, 251)
        Me.cmdRulerWindow.Name = "cmdRulerWindow"
        Me.cmdRulerWindow.Size = New System.Drawing.Size(145, 20)
        Me.cmdRulerWindow.TabIndex = 29
        Me.cmdRulerWindow.Text = "Rulerwindow"
        Me.cmdRulerWindow.UseVisualStyleBackColor = True
        '
        'cmdTrendPicture
        '
        Me.cmdTrendPicture.Location = New System.Drawing.Point(661, 277)
        Me.cmdTrendPicture.Name = "cmdTrendPicture"
        Me.cmdTrendPicture.Size = New System.Drawing.Size(145, 20)
        Me.cmdTrendPicture.TabIndex = 29
        Me.cmdTrendPicture.Text = "Trend Picture"
        Me.cmdTrendPicture.UseVisualStyleBackColor = True
        '
        'TrendViewer1
        '
        Me.TrendViewer1.AutoScaleGrid = True
        Me.TrendViewer1.AutoScaleVisibility = False
        Me.TrendViewer1.CurveButtons = TrendViewer3.Net20.enumCurveButtons.cbNone
        Me.TrendViewer1.Curves = 10
        Me.TrendViewer1.DataWindows = True
        Me.TrendViewer1.DockingScales = False
        Me.TrendViewer1.FixedFont = False
        Me.TrendViewer1.FontScaleFactor = 1.0R
        Me.TrendViewer1.HorizontalScText = False
        Me.TrendViewer1.HorizontalScTextAlign = TrendViewer3.Net20.enumTextAlign.taLeft
        Me.TrendViewer1.Interactive = True
        Me.TrendViewer1.Location = New System.Drawing.Point(2, 12)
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
        Me.TrendViewer1.Size = New System.Drawing.Size(655, 421)
        Me.TrendViewer1.StripChartsStyle = TrendViewer3.Net20.enumStripChartsStyle.scNoStripCharts
        Me.TrendViewer1.TabIndex = 30
        Me.TrendViewer1.TrendAuxLinesCount = CType(3, Short)
        Me.TrendViewer1.TrendAuxLinesStart = CType(25, Short)
        Me.TrendViewer1.TrendAuxLinesStep = CType(25, Short)
        Me.TrendViewer1.TrendBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TrendViewer1.TrendPicture = Nothing
        Me.TrendViewer1.YScales = 10
        Me.TrendViewer1.Zoom = TrendViewer3.Net20.enumTrendZoom.tzZoom
        '
        'CfrmMainNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 445)
        Me.Controls.Add(Me.TrendViewer1)
        Me.Controls.Add(Me.cmdTrendPicture)
        Me.Controls.Add(Me.cmdRulerWindow)
        Me.Controls.Add(Me.chkAddValue)
        Me.Controls.Add(Me.cboTrendCursor)
        Me.Controls.Add(Me.cmdSnapShot)
        Me.Controls.Add(Me.cmdLockUpdate)
        Me.Controls.Add(Me.cmdInteractive)
        Me.Controls.Add(Me.cmdReleaseKey)
        Me.Controls.Add(Me.cmdPrintTrend)
        Me.Controls.Add(Me.cmdTimer)
        Me.Controls.Add(Me.cmdEvents)
        Me.Controls.Add(Me.cmdOutput)
        Me.Controls.Add(Me.cmdYScale)
        Me.Controls.Add(Me.cmdXScale)
        Me.Controls.Add(Me.cmdCurve)
        Me.Controls.Add(Me.cmdProperties)
        Me.Name = "CfrmMainNew"
        Me.Text = "TrendViewer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAddValue As System.Windows.Forms.CheckBox
    Friend WithEvents cboTrendCursor As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSnapShot As System.Windows.Forms.Button
    Friend WithEvents cmdLockUpdate As System.Windows.Forms.Button
    Friend WithEvents cmdInteractive As System.Windows.Forms.Button
    Friend WithEvents cmdReleaseKey As System.Windows.Forms.Button
    Friend WithEvents cmdPrintTrend As System.Windows.Forms.Button
    Friend WithEvents cmdTimer As System.Windows.Forms.Button
    Friend WithEvents cmdEvents As System.Windows.Forms.Button
    Friend WithEvents cmdOutput As System.Windows.Forms.Button
    Friend WithEvents cmdYScale As System.Windows.Forms.Button
    Friend WithEvents cmdXScale As System.Windows.Forms.Button
    Friend WithEvents cmdCurve As System.Windows.Forms.Button
    Friend WithEvents cmdProperties As System.Windows.Forms.Button
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents PropPageImageList As System.Windows.Forms.ImageList
    Friend WithEvents cmdRulerWindow As System.Windows.Forms.Button
    Friend WithEvents cmdTrendPicture As System.Windows.Forms.Button
    Friend WithEvents TrendViewer1 As TrendViewer3.Net20.TrendViewer
End Class
