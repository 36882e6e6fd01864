''' <summary>
''' Main test form that hosts the TrendViewer1 control, places a column of buttons to its right, and
''' opens settings dialogs that each receive the control through InitializeDialog before being
''' shown. Toggle buttons flip a Boolean property on the control and then call UpdateDlg so the
''' button colours match the new state. A timer tick turns the current time into a sine and a cosine
''' through the CTestFunc instance created at load, then hands them to curves 0 to 9: even ids get
''' the sine, odd ids the cosine. The output and event forms are kept in fields and reused on later
''' clicks, and the trace handlers log only once the output form exists.
''' </summary>
Public Class CfrmMainNew
    ''' <summary>
    ''' Created in Load and cleared in Disposed; Timer1_Tick dereferences it without a check, so
    ''' ticks must only run between those two events.
    ''' </summary>
    Private m_TestFunc As CTestFunc = Nothing
    ''' <summary>
    ''' Created on the first Output click and reused afterwards, so trace text collected by the
    ''' window survives between clicks.
    ''' </summary>
    Private m_Tv3OutForm As CfrmOutput = Nothing
    Private m_Tv3EventForm As CfrmEvent = Nothing
    ''' <summary>
    ''' Built together with the form and bound to the control in Load; a separate window is created
    ''' for every Ruler Window click.
    ''' </summary>
    Private m_rulerWndForm As New CfrmRulerWindow()
    ''' <summary>
    ''' Green means the matching control property is True and red means False; called at load and
    ''' after every toggle so the colours follow the control's state.
    ''' </summary>
    Private Sub UpdateDlg()
        cmdReleaseKey.BackColor = IIf(TrendViewer1.ReleaseKey, Color.Green, Color.Red)
        cmdInteractive.BackColor = IIf(TrendViewer1.Interactive, Color.Green, Color.Red)
        cmdLockUpdate.BackColor = IIf(TrendViewer1.LockUpdate, Color.Green, Color.Red)
    End Sub
    Private Sub AddValue(ByVal curveId As Integer, ByVal dateTime As DateTime, ByVal yValue As Double)
    End Sub
    ''' <summary>
    ''' Writes the point straight into the curve's current Data object, so each call overwrites the
    ''' value instead of adding a point.
    ''' </summary>
    Private Sub CurveValue(ByVal curveId As Integer, ByVal dateTime As DateTime, ByVal yValue As Double)

        Dim curve As TrendViewer3.Net20.CTVCurve
        Dim dat As TrendViewer3.Net20.CTVData

        'set curve data, the Value "AddToCurdataList" have to be false !
        curve = TrendViewer1.GetCurve(curveId)
        dat = curve.Data
        ' Converts the X value to an OLE Automation date, in days since 30 Dec 1899; for example,
        ' noon on 1 Jan 1900 becomes 2.5.
        dat.XValue = dateTime.ToOADate
        dat.YValue = yValue

    End Sub
    ' --- TrendViewer  ---
    Private Function IsBinary(ByVal curveId As Integer) As Boolean
        Dim curve As TrendViewer3.Net20.CTVCurve
        curve = TrendViewer1.GetCurve(curveId)
        Dim bin As Boolean = False
        ' The result is True only for tcBinary curves, and any other curve type gives False.
        If (TrendViewer3.Net20.enumCurveTypes.tcBinary = curve.TypeTrendCurve) Then
            bin = True
        Else
            bin = False
        End If
        IsBinary = bin
    End Function
    ''' <summary>
    ''' The combo text is later passed to CTrendSettingsConverter.GetTrendCursorVal, so these
    ''' strings must be names the converter recognises; calling this method again would add
    ''' duplicate entries.
    ''' </summary>
    Private Sub FillTrendCursorCbo()
        cboTrendCursor.Items.Add("tcStandard")
        cboTrendCursor.Items.Add("tcTVRuler")
        cboTrendCursor.Items.Add("tcTHRuler")
        cboTrendCursor.Items.Add("tcScLButton")
        cboTrendCursor.Items.Add("tcScRButton")
        cboTrendCursor.Items.Add("tcScMButton")
        cboTrendCursor.Items.Add("tcTLButton")
        cboTrendCursor.Items.Add("tcTRButton")
        cboTrendCursor.Items.Add("tcTMButton")
    End Sub

    Private Sub YScalePositionTest()
        Dim testFunc As New CTestFunc()
        testFunc.YScalePositionTest(TrendViewer1)
    End Sub
    ''' <summary>
    ''' The order of steps matters: m_TestFunc must exist before any timer tick, and UpdateDlg needs
    ''' the control to be created so it can read its current flags.
    ''' </summary>
    Private Sub CfrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim testXScale As TrendViewer3.Net20.CTVXScale = TrendViewer1.GetXScale(0)

        m_rulerWndForm.InitializeDialog(TrendViewer1)
        chkAddValue.Visible = False
        cmdTimer.Visible = False
        cboTrendCursor.Visible = False
        FillTrendCursorCbo()
        m_TestFunc = New CTestFunc()
        Me.BackColor = TrendViewer1.BackColor
        UpdateDlg()
        ' Runs the layout once by hand so the control and buttons take their positions even if no
        ' Resize event follows the load.
        CfrmMain_Resize(Me, EventArgs.Empty)

    End Sub

    Private Sub CfrmMain_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        m_TestFunc = Nothing
        m_Tv3OutForm = Nothing
        m_Tv3EventForm = Nothing
    End Sub

    ''' <summary>
    ''' Fits the control to the form and puts every button in one column 30 pixels to its right. For
    ''' example, with a form 1000 wide and cmdProperties 100 wide, the control becomes 850 wide and
    ''' each button's Left becomes 880.
    ''' </summary>
    Private Sub CfrmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        TrendViewer1.Width = Me.Width - cmdProperties.Width - 50
        TrendViewer1.Height = Me.Height - 50
        cmdProperties.Left = TrendViewer1.Width + 30
        cmdCurve.Left = TrendViewer1.Width + 30
        cmdXScale.Left = TrendViewer1.Width + 30
        cmdYScale.Left = TrendViewer1.Width + 30
        cmdOutput.Left = TrendViewer1.Width + 30
        cmdEvents.Left = TrendViewer1.Width + 30
        chkAddValue.Left = TrendViewer1.Width + 30
        cmdTimer.Left = TrendViewer1.Width + 30
        cmdPrintTrend.Left = TrendViewer1.Width + 30
        cmdReleaseKey.Left = TrendViewer1.Width + 30
        cmdInteractive.Left = TrendViewer1.Width + 30
        cmdLockUpdate.Left = TrendViewer1.Width + 30
        cboTrendCursor.Left = TrendViewer1.Width + 30
        cmdSnapShot.Left = TrendViewer1.Width + 30
        cmdRulerWindow.Left = TrendViewer1.Width + 30
        cmdTrendPicture.Left = TrendViewer1.Width + 30
    End Sub

    ''' <summary>
    ''' Each click builds a new modal dialog that works directly on TrendViewer1.
    ''' </summary>
    Private Sub cmdProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
        Dim dialog As New CfrmProperties()
        dialog.InitializeDialog(TrendViewer1)
        dialog.ShowDialog(Me)
    End Sub

    Private Sub cmdCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCurve.Click
        Dim dialog As New CfrmCurve
        dialog.InitializeDialog(TrendViewer1)
        dialog.ShowDialog(Me)
    End Sub

    Private Sub cmdXScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXScale.Click
        Dim dialog As New CfrmXScale
        dialog.InitializeDialog(TrendViewer1)
        dialog.ShowDialog(Me)
    End Sub

    Private Sub cmdYScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYScale.Click
        Dim dialog As New CfrmYScale
        dialog.InitializeDialog(TrendViewer1)
        dialog.ShowDialog(Me)
    End Sub

    Private Sub cmdOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutput.Click
        If m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm = New CfrmOutput
        End If
        ' Initialised on every click, even when the window is reused, and shown modelessly so
        ' tracing can continue while the main form is in use.
        m_Tv3OutForm.InitializeDialog()
        m_Tv3OutForm.Show()
    End Sub

    Private Sub cmdEvents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEvents.Click
        If m_Tv3EventForm Is Nothing Then
            m_Tv3EventForm = New CfrmEvent
        End If
        ' Unlike the output form, the reused event form is rebound to the control and shown
        ' modally.
        m_Tv3EventForm.InitializeDialog(TrendViewer1)
        m_Tv3EventForm.ShowDialog(Me)
    End Sub

    Private Sub cmdTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTimer.Click
        ' Uses curve 0, so at least one curve must exist on the control.
        Dim trendCurve As TrendViewer3.Net20.CTVCurve = TrendViewer1.GetCurve(0)
        Dim lineStyle As TrendViewer3.Net20.CTVLineStyle = trendCurve.LineStyle
        lineStyle.Style = True
    End Sub

    Private Sub cmdPrintTrend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintTrend.Click
        Dim doc As New System.Drawing.Printing.PrintDocument()

        ' Updates are locked while the print runs, on an 800 by 1000 area at the origin with the
        ' legend at the bottom, and are unlocked afterwards whatever the previous setting was.
        TrendViewer1.LockUpdate = True
        TrendViewer1.PrintTrend(doc, 0, 0, 800, 1000, False, TrendViewer3.Net20.enumPrintLegendStyles.plBottom)
        TrendViewer1.LockUpdate = False
    End Sub

    Private Sub cmdTrendPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTrendPicture.Click
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.InitialDirectory = "c:\\"
        openFileDialog1.Filter = "txt files (*.jpg)|*.bmp|All files (*.*)|*.*"
        ' FilterIndex counts from 1, so 2 preselects the "All files" entry.
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The picture is replaced only when the user confirms; the loaded image is copied into
            ' a new Bitmap for the control.
            TrendViewer1.TrendPicture = New System.Drawing.Bitmap(Image.FromFile(openFileDialog1.FileName))
        End If

    End Sub

    Private Sub cmdReleaseKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReleaseKey.Click
        ' Change the property ReleaseKey. Sets it to False if it has the
        ' value True and vice versa.
        TrendViewer1.ReleaseKey = Not TrendViewer1.ReleaseKey

        ' Change the name of the button.
        UpdateDlg()
    End Sub

    Private Sub cmdInteractive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInteractive.Click
        ' Change the property Interactive. Sets it to False if it has the
        ' value True and vice versa.
        TrendViewer1.Interactive = Not TrendViewer1.Interactive

        ' Change the name of the button.
        UpdateDlg()
    End Sub

    Private Sub cmdLockUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLockUpdate.Click
        ' Change the property LockUpdate. Sets it to False if it has the
        ' value True and vice versa.
        TrendViewer1.LockUpdate = Not TrendViewer1.LockUpdate

        ' Change the name of the button.
        UpdateDlg()
    End Sub

    Private Sub cmdSnapShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSnapShot.Click
        Dim snapShot As New CfrmSnapShot
        snapShot.ShowDialog(Me)
    End Sub

    Private Sub cboTrendCursor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrendCursor.Click
        Dim trendCursor As Integer
        Dim trendCursorSc As String

        ' The cursor file is read from the application's start folder on every click, so it must
        ' be present there.
        Dim cur As Cursor = New System.Windows.Forms.Cursor(System.IO.Path.Combine(Application.StartupPath, "Crosshair.cur"))

        trendCursorSc = cboTrendCursor.Text
        ' The selected name is mapped to a number and then cast to enumMouseCursor, so the
        ' converter's values must line up with that enum.
        trendCursor = CTrendSettingsConverter.GetTrendCursorVal(trendCursorSc)
        TrendViewer1.SetTrendCursor(CType(trendCursor, TrendViewer3.Net20.enumMouseCursor), cur)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Dim dateTime As DateTime = System.DateTime.Now
        ' The angle comes from the current time, and both curve values on this tick derive from
        ' that single angle.
        Dim degree As Double = m_TestFunc.TimeToDegree(dateTime)
        Dim sinus As Double = m_TestFunc.Sinus(degree)
        Dim cosinus As Double = m_TestFunc.Cosinus(degree)
        Dim index As Integer = 0

        If chkAddValue.Checked Then
            ' Index is still 0 at this point, so only curve 0's type is checked; because 0 Mod 2
            ' is 0, only the sine value is swapped for the binary value.
            If Me.IsBinary(index) Then
                If index Mod 2 = 0 Then
                    sinus = m_TestFunc.Binary
                Else
                    cosinus = m_TestFunc.Binary
                End If
            End If

            ' Curves 0, 2, 4, 6 and 8 receive the sine and curves 1, 3, 5, 7 and 9 receive the
            ' cosine, so ten curves must exist.
            For index = 0 To 9
                If index Mod 2 = 0 Then
                    Me.AddValue(index, dateTime, sinus)
                Else
                    Me.AddValue(index, dateTime, cosinus)
                End If
            Next

        Else
            ' In this mode each curve's current data point is overwritten through CurveValue.
            For index = 0 To 9
                If index Mod 2 = 0 Then
                    Me.CurveValue(index, dateTime, sinus)
                Else
                    Me.CurveValue(index, dateTime, cosinus)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Tracing happens only after the output form has been opened at least once; before that, these
    ''' events are ignored.
    ''' </summary>
    Private Sub TrendViewer3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_Click")
        End If
    End Sub

    Private Sub TrendViewer3_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_DblClick")
        End If
    End Sub

    Private Sub TrendViewer3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_KeyDown")
        End If
    End Sub

    Private Sub TrendViewer3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_KeyUp")
        End If
    End Sub

    Private Sub TrendViewer3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_MouseDown")
        End If
    End Sub

    Private Sub TrendViewer3_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_MouseMove")
        End If
    End Sub

    Private Sub TrendViewer3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not m_Tv3OutForm Is Nothing Then
            m_Tv3OutForm.Trace("TrendViewer3_MouseUp")
        End If
    End Sub

    ''' <summary>
    ''' Each click opens a fresh modeless ruler window owned by this form, separate from the one
    ''' held in m_rulerWndForm.
    ''' </summary>
    Private Sub cmdRulerWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRulerWindow.Click
        Dim rulerWindowDlg As New CfrmRulerWindow()
        rulerWindowDlg.InitializeDialog(TrendViewer1)
        rulerWindowDlg.Show(Me)
    End Sub

    Private Sub TrendViewer1_RulerPosChanged(ByVal ruler As Object)
    End Sub

    Private Sub TrendViewer1_XScActualRangeChanging(ByVal xScale As Object, ByVal min As Double, ByVal max As Double)

    End Sub

    Private Sub TrendViewer1_CurveYScaleChanged(ByVal Curve As Object) Handles TrendViewer1.CurveYScaleChanged
        ' CType throws an InvalidCastException if the event passes an object that is not a
        ' CTVCurve.
        Dim curve1 As TrendViewer3.Net20.CTVCurve = CType(Curve, TrendViewer3.Net20.CTVCurve)

        Dim tmp As Object = 0
    End Sub
End Class
