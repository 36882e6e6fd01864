<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmCurve
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboCurve1 = New System.Windows.Forms.ComboBox
        Me.cmdCapture = New System.Windows.Forms.Button
        Me.cboCurve2 = New System.Windows.Forms.ComboBox
        Me.cmdExchangePriority = New System.Windows.Forms.Button
        Me.lblX = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblState = New System.Windows.Forms.Label
        Me.txtCurXData = New System.Windows.Forms.TextBox
        Me.txtCurYData = New System.Windows.Forms.TextBox
        Me.txtCurState = New System.Windows.Forms.TextBox
        Me.lblCurrent = New System.Windows.Forms.Label
        Me.txtRulerYData = New System.Windows.Forms.TextBox
        Me.txtRulerXData = New System.Windows.Forms.TextBox
        Me.lblRuler = New System.Windows.Forms.Label
        Me.txtXDataMin = New System.Windows.Forms.TextBox
        Me.txtYDataMin = New System.Windows.Forms.TextBox
        Me.lblMin = New System.Windows.Forms.Label
        Me.txtXDataMax = New System.Windows.Forms.TextBox
        Me.txtYDataMax = New System.Windows.Forms.TextBox
        Me.lblMax = New System.Windows.Forms.Label
        Me.txtXCount = New System.Windows.Forms.TextBox
        Me.txtYCount = New System.Windows.Forms.TextBox
        Me.txtMaxCount = New System.Windows.Forms.TextBox
        Me.lblCount1 = New System.Windows.Forms.Label
        Me.lblMaxCount = New System.Windows.Forms.Label
        Me.gpbData = New System.Windows.Forms.GroupBox
        Me.chkState = New System.Windows.Forms.CheckBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.cmdLineStates = New System.Windows.Forms.Button
        Me.cmdDeleteCurve = New System.Windows.Forms.Button
        Me.cmdRplData = New System.Windows.Forms.Button
        Me.cmdAddData = New System.Windows.Forms.Button
        Me.txtSymbolStep = New System.Windows.Forms.TextBox
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.txtStart = New System.Windows.Forms.TextBox
        Me.lblSymbolStep = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.lblCount2 = New System.Windows.Forms.Label
        Me.cboTestFunc = New System.Windows.Forms.ComboBox
        Me.gpbCycle = New System.Windows.Forms.GroupBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.cmdUnlimited = New System.Windows.Forms.Button
        Me.cmdDecrease = New System.Windows.Forms.Button
        Me.cmdIncrease = New System.Windows.Forms.Button
        Me.gpbFind = New System.Windows.Forms.GroupBox
        Me.chkByValue = New System.Windows.Forms.CheckBox
        Me.chkTrdRuler = New System.Windows.Forms.CheckBox
        Me.cmdFindNext = New System.Windows.Forms.Button
        Me.cmdFindFirst = New System.Windows.Forms.Button
        Me.txtPos = New System.Windows.Forms.TextBox
        Me.lblPos = New System.Windows.Forms.Label
        Me.txtEpsilon = New System.Windows.Forms.TextBox
        Me.txtFindValue = New System.Windows.Forms.TextBox
        Me.lblEpsilon = New System.Windows.Forms.Label
        Me.lblValue = New System.Windows.Forms.Label
        Me.gpbData.SuspendLayout()
        Me.gpbCycle.SuspendLayout()
        Me.gpbFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboCurve1
        '
        Me.cboCurve1.FormattingEnabled = True
        Me.cboCurve1.Items.AddRange(New Object() {"Curve1", "Curve2", "Curve3", "Curve4", "Curve5", "Curve6", "Curve7", "Curve8", "Curve9", "Curve10"})
        Me.cboCurve1.Location = New System.Drawing.Point(13, 15)
        Me.cboCurve1.Name = "cboCurve1"
        Me.cboCurve1.Size = New System.Drawing.Size(96, 21)
        Me.cboCurve1.TabIndex = 0
        Me.cboCurve1.Text = "Curve1"
        '
        'cmdCapture
        '
        Me.cmdCapture.Location = New System.Drawing.Point(12, 42)
        Me.cmdCapture.Name = "cmdCapture"
        Me.cmdCapture.Size = New System.Drawing.Size(97, 26)
        Me.cmdCapture.TabIndex = 1
        Me.cmdCapture.Text = "Capture"
        Me.cmdCapture.UseVisualStyleBackColor = True
        '
        'cboCurve2
        '
        Me.cboCurve2.FormattingEnabled = True
        Me.cboCurve2.Items.AddRange(New Object() {"Curve1", "Curve2", "Curve3", "Curve4", "Curve5", "Curve6", "Curve7", "Curve8", "Curve9", "Curve10"})
        Me.cboCurve2.Location = New System.Drawing.Point(12, 86)
        Me.cboCurve2.Name = "cboCurve2"
        Me.cboCurve2.Size = New System.Drawing.Size(97, 21)
        Me.cboCurve2.TabIndex = 2
        Me.cboCurve2.Text = "Curve1"
        '
        'cmdExchangePriority
        '
        Me.cmdExchangePriority.Location = New System.Drawing.Point(12, 113)
        Me.cmdExchangePriority.Name = "cmdExchangePriority"
        Me.cmdExchangePriority.Size = New System.Drawing.Size(97, 27)
        Me.cmdExchangePriority.TabIndex = 3
        Me.cmdExchangePriority.Text = "Exchange Priority"
        Me.cmdExchangePriority.UseVisualStyleBackColor = True
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(125, 44)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(14, 13)
        Me.lblX.TabIndex = 4
        Me.lblX.Text = "X"
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.Location = New System.Drawing.Point(125, 72)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(14, 13)
        Me.lblY.TabIndex = 5
        Me.lblY.Text = "Y"
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(125, 98)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(32, 13)
        Me.lblState.TabIndex = 6
        Me.lblState.Text = "State"
        '
        'txtCurXData
        '
        Me.txtCurXData.Enabled = False
        Me.txtCurXData.Location = New System.Drawing.Point(171, 41)
        Me.txtCurXData.Name = "txtCurXData"
        Me.txtCurXData.Size = New System.Drawing.Size(95, 20)
        Me.txtCurXData.TabIndex = 7
        '
        'txtCurYData
        '
        Me.txtCurYData.Enabled = False
        Me.txtCurYData.Location = New System.Drawing.Point(171, 69)
        Me.txtCurYData.Name = "txtCurYData"
        Me.txtCurYData.Size = New System.Drawing.Size(95, 20)
        Me.txtCurYData.TabIndex = 8
        '
        'txtCurState
        '
        Me.txtCurState.Enabled = False
        Me.txtCurState.Location = New System.Drawing.Point(171, 96)
        Me.txtCurState.Name = "txtCurState"
        Me.txtCurState.Size = New System.Drawing.Size(95, 20)
        Me.txtCurState.TabIndex = 9
        '
        'lblCurrent
        '
        Me.lblCurrent.AutoSize = True
        Me.lblCurrent.Location = New System.Drawing.Point(168, 18)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(41, 13)
        Me.lblCurrent.TabIndex = 10
        Me.lblCurrent.Text = "Current"
        '
        'txtRulerYData
        '
        Me.txtRulerYData.Enabled = False
        Me.txtRulerYData.Location = New System.Drawing.Point(276, 69)
        Me.txtRulerYData.Name = "txtRulerYData"
        Me.txtRulerYData.Size = New System.Drawing.Size(95, 20)
        Me.txtRulerYData.TabIndex = 11
        '
        'txtRulerXData
        '
        Me.txtRulerXData.Enabled = False
        Me.txtRulerXData.Location = New System.Drawing.Point(276, 41)
        Me.txtRulerXData.Name = "txtRulerXData"
        Me.txtRulerXData.Size = New System.Drawing.Size(95, 20)
        Me.txtRulerXData.TabIndex = 12
        '
        'lblRuler
        '
        Me.lblRuler.AutoSize = True
        Me.lblRuler.Location = New System.Drawing.Point(273, 18)
        Me.lblRuler.Name = "lblRuler"
        Me.lblRuler.Size = New System.Drawing.Size(32, 13)
        Me.lblRuler.TabIndex = 13
        Me.lblRuler.Text = "Ruler"
        '
        'txtXDataMin
        '
        Me.txtXDataMin.Enabled = False
        Me.txtXDataMin.Location = New System.Drawing.Point(385, 42)
        Me.txtXDataMin.Name = "txtXDataMin"
        Me.txtXDataMin.Size = New System.Drawing.Size(95, 20)
        Me.txtXDataMin.TabIndex = 14
        '
        'txtYDataMin
        '
        Me.txtYDataMin.Enabled = False
        Me.txtYDataMin.Location = New System.Drawing.Point(385, 68)
        Me.txtYDataMin.Name = "txtYDataMin"
        Me.txtYDataMin.Size = New System.Drawing.Size(95, 20)
        Me.txtYDataMin.TabIndex = 15
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(382, 18)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(24, 13)
        Me.lblMin.TabIndex = 16
        Me.lblMin.Text = "Min"
        '
        'txtXDataMax
        '
        Me.txtXDataMax.Enabled = False
        Me.txtXDataMax.Location = New System.Drawing.Point(487, 41)
        Me.txtXDataMax.Name = "txtXDataMax"
        Me.txtXDataMax.Size = New System.Drawing.Size(95, 20)
        Me.txtXDataMax.TabIndex = 17
        '
        'txtYDataMax
        '
        Me.txtYDataMax.Enabled = False
        Me.txtYDataMax.Location = New System.Drawing.Point(487, 69)
        Me.txtYDataMax.Name = "txtYDataMax"
        Me.txtYDataMax.Size = New System.Drawing.Size(95, 20)
        Me.txtYDataMax.TabIndex = 18
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(484, 18)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(27, 13)
        Me.lblMax.TabIndex = 19
        Me.lblMax.Text = "Max"
        '
        'txtXCount
        '
        Me.txtXCount.Enabled = False
        Me.txtXCount.Location = New System.Drawing.Point(588, 41)
        Me.txtXCount.Name = "txtXCount"
        Me.txtXCount.Size = New System.Drawing.Size(68, 20)
        Me.txtXCount.TabIndex = 20
        '
        'txtYCount
        '
        Me.txtYCount.Enabled = False
        Me.txtYCount.Location = New System.Drawing.Point(588, 69)
        Me.txtYCount.Name = "txtYCount"
        Me.txtYCount.Size = New System.Drawing.Size(68, 20)
        Me.txtYCount.TabIndex = 21
        '
        'txtMaxCount
        '
        Me.txtMaxCount.Enabled = False
        Me.txtMaxCount.Location = New System.Drawing.Point(588, 98)
        Me.txtMaxCount.Name = "txtMaxCount"
        Me.txtMaxCount.Size = New System.Drawing.Size(68, 20)
        Me.txtMaxCount.TabIndex = 22
        '
        'lblCount1
        '
        Me.lblCount1.AutoSize = True
        Me.lblCount1.Location = New System.Drawing.Point(585, 18)
        Me.lblCount1.Name = "lblCount1"
        Me.lblCount1.Size = New System.Drawing.Size(35, 13)
        Me.lblCount1.TabIndex = 23
        Me.lblCount1.Text = "Count"
        '
        'lblMaxCount
        '
        Me.lblMaxCount.AutoSize = True
        Me.lblMaxCount.Location = New System.Drawing.Point(529, 102)
        Me.lblMaxCount.Name = "lblMaxCount"
        Me.lblMaxCount.Size = New System.Drawing.Size(55, 13)
        Me.lblMaxCount.TabIndex = 24
        Me.lblMaxCount.Text = "MaxCount"
        '
        'gpbData
        '
        Me.gpbData.Controls.Add(Me.chkState)
        Me.gpbData.Controls.Add(Me.txtState)
        Me.gpbData.Controls.Add(Me.cmdLineStates)
        Me.gpbData.Controls.Add(Me.cmdDeleteCurve)
        Me.gpbData.Controls.Add(Me.cmdRplData)
        Me.gpbData.Controls.Add(Me.cmdAddData)
        Me.gpbData.Controls.Add(Me.txtSymbolStep)
        Me.gpbData.Controls.Add(Me.txtCount)
        Me.gpbData.Controls.Add(Me.txtStart)
        Me.gpbData.Controls.Add(Me.lblSymbolStep)
        Me.gpbData.Controls.Add(Me.lblStart)
        Me.gpbData.Controls.Add(Me.lblCount2)
        Me.gpbData.Controls.Add(Me.cboTestFunc)
        Me.gpbData.Location = New System.Drawing.Point(13, 146)
        Me.gpbData.Name = "gpbData"
        Me.gpbData.Size = New System.Drawing.Size(263, 168)
        Me.gpbData.TabIndex = 25
        Me.gpbData.TabStop = False
        Me.gpbData.Text = "Data"
        '
        'chkState
        '
        Me.chkState.AutoSize = True
        Me.chkState.Location = New System.Drawing.Point(14, 139)
        Me.chkState.Name = "chkState"
        Me.chkState.Size = New System.Drawing.Size(51, 17)
        Me.chkState.TabIndex = 29
        Me.chkState.Text = "State"
        Me.chkState.UseVisualStyleBackColor = True
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(76, 136)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(68, 20)
        Me.txtState.TabIndex = 27
        Me.txtState.Text = "0"
        '
        'cmdLineStates
        '
        Me.cmdLineStates.Location = New System.Drawing.Point(158, 132)
        Me.cmdLineStates.Name = "cmdLineStates"
        Me.cmdLineStates.Size = New System.Drawing.Size(97, 26)
        Me.cmdLineStates.TabIndex = 27
        Me.cmdLineStates.Text = "LineStates"
        Me.cmdLineStates.UseVisualStyleBackColor = True
        '
        'cmdDeleteCurve
        '
        Me.cmdDeleteCurve.Location = New System.Drawing.Point(158, 84)
        Me.cmdDeleteCurve.Name = "cmdDeleteCurve"
        Me.cmdDeleteCurve.Size = New System.Drawing.Size(97, 26)
        Me.cmdDeleteCurve.TabIndex = 27
        Me.cmdDeleteCurve.Text = "Delete Curve"
        Me.cmdDeleteCurve.UseVisualStyleBackColor = True
        '
        'cmdRplData
        '
        Me.cmdRplData.Location = New System.Drawing.Point(158, 52)
        Me.cmdRplData.Name = "cmdRplData"
        Me.cmdRplData.Size = New System.Drawing.Size(97, 26)
        Me.cmdRplData.TabIndex = 27
        Me.cmdRplData.Text = "Replace Data"
        Me.cmdRplData.UseVisualStyleBackColor = True
        '
        'cmdAddData
        '
        Me.cmdAddData.Location = New System.Drawing.Point(158, 19)
        Me.cmdAddData.Name = "cmdAddData"
        Me.cmdAddData.Size = New System.Drawing.Size(97, 26)
        Me.cmdAddData.TabIndex = 26
        Me.cmdAddData.Text = "Add Data"
        Me.cmdAddData.UseVisualStyleBackColor = True
        '
        'txtSymbolStep
        '
        Me.txtSymbolStep.Location = New System.Drawing.Point(76, 97)
        Me.txtSymbolStep.Name = "txtSymbolStep"
        Me.txtSymbolStep.Size = New System.Drawing.Size(68, 20)
        Me.txtSymbolStep.TabIndex = 28
        Me.txtSymbolStep.Text = "0"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(76, 71)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(68, 20)
        Me.txtCount.TabIndex = 27
        Me.txtCount.Text = "0"
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(76, 46)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(68, 20)
        Me.txtStart.TabIndex = 26
        Me.txtStart.Text = "0"
        '
        'lblSymbolStep
        '
        Me.lblSymbolStep.AutoSize = True
        Me.lblSymbolStep.Location = New System.Drawing.Point(3, 100)
        Me.lblSymbolStep.Name = "lblSymbolStep"
        Me.lblSymbolStep.Size = New System.Drawing.Size(63, 13)
        Me.lblSymbolStep.TabIndex = 28
        Me.lblSymbolStep.Text = "SymbolStep"
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(6, 49)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(29, 13)
        Me.lblStart.TabIndex = 27
        Me.lblStart.Text = "Start"
        '
        'lblCount2
        '
        Me.lblCount2.AutoSize = True
        Me.lblCount2.Location = New System.Drawing.Point(6, 74)
        Me.lblCount2.Name = "lblCount2"
        Me.lblCount2.Size = New System.Drawing.Size(35, 13)
        Me.lblCount2.TabIndex = 26
        Me.lblCount2.Text = "Count"
        '
        'cboTestFunc
        '
        Me.cboTestFunc.FormattingEnabled = True
        Me.cboTestFunc.Items.AddRange(New Object() {"sinus", "cosinus", "sinuscosinus", "exponential", "random curve", "random binary curve", "not linear curve"})
        Me.cboTestFunc.Location = New System.Drawing.Point(6, 19)
        Me.cboTestFunc.Name = "cboTestFunc"
        Me.cboTestFunc.Size = New System.Drawing.Size(138, 21)
        Me.cboTestFunc.TabIndex = 26
        Me.cboTestFunc.Text = "cosinussinus"
        '
        'gpbCycle
        '
        Me.gpbCycle.Controls.Add(Me.Button4)
        Me.gpbCycle.Controls.Add(Me.Button3)
        Me.gpbCycle.Controls.Add(Me.Button2)
        Me.gpbCycle.Controls.Add(Me.Button1)
        Me.gpbCycle.Controls.Add(Me.cmdUnlimited)
        Me.gpbCycle.Controls.Add(Me.cmdDecrease)
        Me.gpbCycle.Controls.Add(Me.cmdIncrease)
        Me.gpbCycle.Location = New System.Drawing.Point(287, 146)
        Me.gpbCycle.Name = "gpbCycle"
        Me.gpbCycle.Size = New System.Drawing.Size(127, 167)
        Me.gpbCycle.TabIndex = 26
        Me.gpbCycle.TabStop = False
        Me.gpbCycle.Text = "Cycle"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(91, 142)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(27, 24)
        Me.Button4.TabIndex = 33
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(91, 119)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(27, 22)
        Me.Button3.TabIndex = 32
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(16, 141)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(65, 25)
        Me.Button2.TabIndex = 31
        Me.Button2.Text = "X-YAdd"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 116)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 26)
        Me.Button1.TabIndex = 30
        Me.Button1.Text = "Daylight"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'cmdUnlimited
        '
        Me.cmdUnlimited.Location = New System.Drawing.Point(16, 84)
        Me.cmdUnlimited.Name = "cmdUnlimited"
        Me.cmdUnlimited.Size = New System.Drawing.Size(97, 26)
        Me.cmdUnlimited.TabIndex = 29
        Me.cmdUnlimited.Text = "Unlimited"
        Me.cmdUnlimited.UseVisualStyleBackColor = True
        '
        'cmdDecrease
        '
        Me.cmdDecrease.Location = New System.Drawing.Point(16, 19)
        Me.cmdDecrease.Name = "cmdDecrease"
        Me.cmdDecrease.Size = New System.Drawing.Size(97, 26)
        Me.cmdDecrease.TabIndex = 27
        Me.cmdDecrease.Text = "Decrease"
        Me.cmdDecrease.UseVisualStyleBackColor = True
        '
        'cmdIncrease
        '
        Me.cmdIncrease.Location = New System.Drawing.Point(16, 52)
        Me.cmdIncrease.Name = "cmdIncrease"
        Me.cmdIncrease.Size = New System.Drawing.Size(97, 26)
        Me.cmdIncrease.TabIndex = 28
        Me.cmdIncrease.Text = "Increase"
        Me.cmdIncrease.UseVisualStyleBackColor = True
        '
        'gpbFind
        '
        Me.gpbFind.Controls.Add(Me.chkByValue)
        Me.gpbFind.Controls.Add(Me.chkTrdRuler)
        Me.gpbFind.Controls.Add(Me.cmdFindNext)
        Me.gpbFind.Controls.Add(Me.cmdFindFirst)
        Me.gpbFind.Controls.Add(Me.txtPos)
        Me.gpbFind.Controls.Add(Me.lblPos)
        Me.gpbFind.Controls.Add(Me.txtEpsilon)
        Me.gpbFind.Controls.Add(Me.txtFindValue)
        Me.gpbFind.Controls.Add(Me.lblEpsilon)
        Me.gpbFind.Controls.Add(Me.lblValue)
        Me.gpbFind.Location = New System.Drawing.Point(430, 146)
        Me.gpbFind.Name = "gpbFind"
        Me.gpbFind.Size = New System.Drawing.Size(226, 166)
        Me.gpbFind.TabIndex = 27
        Me.gpbFind.TabStop = False
        Me.gpbFind.Text = "Find"
        '
        'chkByValue
        '
        Me.chkByValue.AutoSize = True
        Me.chkByValue.Location = New System.Drawing.Point(112, 116)
        Me.chkByValue.Name = "chkByValue"
        Me.chkByValue.Size = New System.Drawing.Size(68, 17)
        Me.chkByValue.TabIndex = 31
        Me.chkByValue.Text = "By Value"
        Me.chkByValue.UseVisualStyleBackColor = True
        '
        'chkTrdRuler
        '
        Me.chkTrdRuler.AutoSize = True
        Me.chkTrdRuler.Location = New System.Drawing.Point(9, 116)
        Me.chkTrdRuler.Name = "chkTrdRuler"
        Me.chkTrdRuler.Size = New System.Drawing.Size(79, 17)
        Me.chkTrdRuler.TabIndex = 30
        Me.chkTrdRuler.Text = "TrendRuler"
        Me.chkTrdRuler.UseVisualStyleBackColor = True
        '
        'cmdFindNext
        '
        Me.cmdFindNext.Location = New System.Drawing.Point(112, 84)
        Me.cmdFindNext.Name = "cmdFindNext"
        Me.cmdFindNext.Size = New System.Drawing.Size(97, 26)
        Me.cmdFindNext.TabIndex = 29
        Me.cmdFindNext.Text = "FindNext"
        Me.cmdFindNext.UseVisualStyleBackColor = True
        '
        'cmdFindFirst
        '
        Me.cmdFindFirst.Location = New System.Drawing.Point(9, 84)
        Me.cmdFindFirst.Name = "cmdFindFirst"
        Me.cmdFindFirst.Size = New System.Drawing.Size(97, 26)
        Me.cmdFindFirst.TabIndex = 28
        Me.cmdFindFirst.Text = "FindFirst"
        Me.cmdFindFirst.UseVisualStyleBackColor = True
        '
        'txtPos
        '
        Me.txtPos.Location = New System.Drawing.Point(141, 50)
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(68, 20)
        Me.txtPos.TabIndex = 29
        Me.txtPos.Text = "0"
        '
        'lblPos
        '
        Me.lblPos.AutoSize = True
        Me.lblPos.Location = New System.Drawing.Point(138, 26)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(25, 13)
        Me.lblPos.TabIndex = 29
        Me.lblPos.Text = "Pos"
        '
        'txtEpsilon
        '
        Me.txtEpsilon.Location = New System.Drawing.Point(57, 50)
        Me.txtEpsilon.Name = "txtEpsilon"
        Me.txtEpsilon.Size = New System.Drawing.Size(68, 20)
        Me.txtEpsilon.TabIndex = 29
        Me.txtEpsilon.Text = "-1"
        '
        'txtFindValue
        '
        Me.txtFindValue.Location = New System.Drawing.Point(57, 23)
        Me.txtFindValue.Name = "txtFindValue"
        Me.txtFindValue.Size = New System.Drawing.Size(68, 20)
        Me.txtFindValue.TabIndex = 28
        Me.txtFindValue.Text = "10"
        '
        'lblEpsilon
        '
        Me.lblEpsilon.AutoSize = True
        Me.lblEpsilon.Location = New System.Drawing.Point(6, 53)
        Me.lblEpsilon.Name = "lblEpsilon"
        Me.lblEpsilon.Size = New System.Drawing.Size(41, 13)
        Me.lblEpsilon.TabIndex = 29
        Me.lblEpsilon.Text = "Epsilon"
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(6, 27)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(34, 13)
        Me.lblValue.TabIndex = 28
        Me.lblValue.Text = "Value"
        '
        'CfrmCurve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(668, 327)
        Me.Controls.Add(Me.gpbFind)
        Me.Controls.Add(Me.gpbCycle)
        Me.Controls.Add(Me.gpbData)
        Me.Controls.Add(Me.lblMaxCount)
        Me.Controls.Add(Me.lblCount1)
        Me.Controls.Add(Me.txtMaxCount)
        Me.Controls.Add(Me.txtYCount)
        Me.Controls.Add(Me.txtXCount)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.txtYDataMax)
        Me.Controls.Add(Me.txtXDataMax)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.txtYDataMin)
        Me.Controls.Add(Me.txtXDataMin)
        Me.Controls.Add(Me.lblRuler)
        Me.Controls.Add(Me.txtRulerXData)
        Me.Controls.Add(Me.txtRulerYData)
        Me.Controls.Add(Me.lblCurrent)
        Me.Controls.Add(Me.txtCurState)
        Me.Controls.Add(Me.txtCurYData)
        Me.Controls.Add(Me.txtCurXData)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.cmdExchangePriority)
        Me.Controls.Add(Me.cboCurve2)
        Me.Controls.Add(Me.cmdCapture)
        Me.Controls.Add(Me.cboCurve1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CfrmCurve"
        Me.Text = "Curve"
        Me.gpbData.ResumeLayout(False)
        Me.gpbData.PerformLayout()
        Me.gpbCycle.ResumeLayout(False)
        Me.gpbFind.ResumeLayout(False)
        Me.gpbFind.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboCurve1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCapture As System.Windows.Forms.Button
    Friend WithEvents cboCurve2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdExchangePriority As System.Windows.Forms.Button
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents txtCurXData As System.Windows.Forms.TextBox
    Friend WithEvents txtCurYData As System.Windows.Forms.TextBox
    Friend WithEvents txtCurState As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Friend WithEvents txtRulerYData As System.Windows.Forms.TextBox
    Friend WithEvents txtRulerXData As System.Windows.Forms.TextBox
    Friend WithEvents lblRuler As System.Windows.Forms.Label
    Friend WithEvents txtXDataMin As System.Windows.Forms.TextBox
    Friend WithEvents txtYDataMin As System.Windows.Forms.TextBox
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents txtXDataMax As System.Windows.Forms.TextBox
    Friend WithEvents txtYDataMax As System.Windows.Forms.TextBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents txtXCount As System.Windows.Forms.TextBox
    Friend WithEvents txtYCount As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxCount As System.Windows.Forms.TextBox
    Friend WithEvents lblCount1 As System.Windows.Forms.Label
    Friend WithEvents lblMaxCount As System.Windows.Forms.Label
    Friend WithEvents gpbData As System.Windows.Forms.GroupBox
    Friend WithEvents cboTestFunc As System.Windows.Forms.ComboBox
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents lblCount2 As System.Windows.Forms.Label
    Friend WithEvents lblSymbolStep As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents txtSymbolStep As System.Windows.Forms.TextBox
    Friend WithEvents cmdAddData As System.Windows.Forms.Button
    Friend WithEvents cmdRplData As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteCurve As System.Windows.Forms.Button
    Friend WithEvents cmdLineStates As System.Windows.Forms.Button
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents chkState As System.Windows.Forms.CheckBox
    Friend WithEvents gpbCycle As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDecrease As System.Windows.Forms.Button
    Friend WithEvents cmdIncrease As System.Windows.Forms.Button
    Friend WithEvents cmdUnlimited As System.Windows.Forms.Button
    Friend WithEvents gpbFind As System.Windows.Forms.GroupBox
    Friend WithEvents lblEpsilon As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents txtFindValue As System.Windows.Forms.TextBox
    Friend WithEvents txtEpsilon As System.Windows.Forms.TextBox
    Friend WithEvents lblPos As System.Windows.Forms.Label
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents cmdFindFirst As System.Windows.Forms.Button
    Friend WithEvents cmdFindNext As System.Windows.Forms.Button
    Friend WithEvents chkTrdRuler As System.Windows.Forms.CheckBox
    Friend WithEvents chkByValue As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
End Class
