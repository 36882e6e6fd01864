''' <summary>
''' A property dialog that edits a TrendViewer control's settings through one tree of pages and one
''' shared flex grid. InitializeDialog creates seven page objects, each bound to the same grid,
''' dialogs and control. It then builds the tree from the Y-scale and curve counts and loads the
''' page for the selected node. Choosing another node, OK or Apply first commits the shown page
''' through AcceptCurPage, and UpdatePropertyPages then refills the grid for the selected path.
''' Every grid event is routed to the General page object, whichever page is shown, so
''' InitializeDialog must succeed before the grid or tree handlers run.
''' </summary>
Public Class CfrmProperties
#Region "Global Variables"
    ''' <summary>
    ''' Tree helper that owns the TreeView and reports which node, and so which page, is currently
    ''' selected.
    ''' </summary>
    Private WithEvents m_TreePropPage As CTreePropPage
    ''' <summary>
    ''' Page objects that all draw into the same grid, so only the page for the selected node is
    ''' loaded at any time.
    ''' </summary>
    Private m_FxPageGeneral As CFxPageGeneral
    Private m_FxPageRuler As CFxPageRuler
    Private m_FxPageScaleGeneral As CFxPageScaleGeneral
    Private m_FxPageXScale As CFxPageXScale
    Private m_FxPageYScale As CFxPageYScale
    Private m_FxPageCurveGeneral As CFxPageCurveGeneral
    Private m_FxPageCurveX As CFxPageCurveX
    Public m_TrendFont As Font = Nothing
#End Region
#Region "Modules"
#Region "Private Modules"
    ''' <summary>
    ''' Copies the current grid row's name and comment from the General page into the two labels
    ''' under the grid.
    ''' </summary>
    Private Sub UpdateComment()
        Dim strRowName As String
        Dim strRowComment As String

        strRowName = m_FxPageGeneral.CurRowName(False)
        Me.lblRowName.Text = strRowName
        strRowComment = m_FxPageGeneral.CurRowComment(True)
        Me.lblRowComment.Text = strRowComment
    End Sub

    ''' <summary>
    ''' Commits the page that is currently shown, chosen by the tree's selected path rather than by
    ''' the new selection.
    ''' </summary>
    Private Sub AcceptCurPage()
        ' An empty path means no node is selected, so there is no page to commit.
        If m_TreePropPage.CurSelectedNodeFullPath = String.Empty Then Exit Sub
        If m_TreePropPage.CurNodeIsGeneralPath = True Then
            m_FxPageGeneral.Accept()
        ElseIf m_TreePropPage.CurNodeIsRulerPath = True Then
            m_FxPageRuler.Accept()
        ElseIf m_TreePropPage.CurNodeIsScaleGeneralPath = True Then
            m_FxPageScaleGeneral.Accept()
            ' Accepting this page can change the Y-scale count, so the tree is rebuilt with the
            ' new count and the current curve count.
            m_TreePropPage.BuildScaleCurveTree(Me.m_FxPageScaleGeneral.YScaleCount, Me.m_FxPageCurveGeneral.CurveCount)
        ElseIf m_TreePropPage.CurNodeIsXScalesPath = True Then
            m_FxPageXScale.Accept()
        ElseIf m_TreePropPage.CurNodeIsYScalesPath = True Then
            m_FxPageYScale.Accept()
            ' Reloads the Y-scale page after committing it, so the grid shows the values just
            ' written.
            Me.m_FxPageYScale.InitPropPage()
        ElseIf m_TreePropPage.CurNodeIsCurvesGeneralPath = True Then
            m_FxPageCurveGeneral.Accept()
            ' Accepting this page can change the curve count, so the tree is rebuilt the same way
            ' as for the scale page.
            m_TreePropPage.BuildScaleCurveTree(Me.m_FxPageScaleGeneral.YScaleCount, Me.m_FxPageCurveGeneral.CurveCount)
        ElseIf m_TreePropPage.CurNodeIsCurveXPath = True Then
            m_FxPageCurveX.Accept()
        Else
            'This should never hapen
        End If
    End Sub

    ''' <summary>
    ''' Loads the page for a node path. Numbered curve and Y-scale nodes are matched as
    ''' case-insensitive substrings, and all other nodes only by exact path.
    ''' </summary>
    Private Sub UpdatePropertyPages(ByVal nodeFullPath As String)
        Dim pages As Object
        Dim tCurve As String
        Dim tIndex As String
        Dim nCurveNumber As Integer
        Dim nYScaleNumber As Integer

        ' Example: "Configuration Properties\Curves\Curve3" gives last segment "Curve3", then "3",
        ' so UpdatePropertyPage gets index 2. "Curves\General" does not match, because "Curve"
        ' must follow "Curves\" directly.
        If InStr(1, nodeFullPath, "Configuration Properties\Curves\Curve", CompareMethod.Text) > 0 Then
            pages = Split(nodeFullPath, "\")
            If UBound(pages) >= 0 Then
                tCurve = pages(UBound(pages))
            Else
                tCurve = ""
            End If
            tIndex = Replace(tCurve, "Curve", "")
            ' If the remainder is not numeric, nCurveNumber stays 0 and the page receives index
            ' -1.
            If IsNumeric(tIndex) = True Then nCurveNumber = Val(tIndex)
            m_FxPageCurveX.UpdatePropertyPage(nCurveNumber - 1)
        ElseIf InStr(1, nodeFullPath, "Configuration Properties\Scales\YScales\YScale", CompareMethod.Text) > 0 Then
            pages = Split(nodeFullPath, "\")
            If UBound(pages) >= 0 Then
                tCurve = pages(UBound(pages))
            Else
                tCurve = ""
            End If
            tIndex = Replace(tCurve, "YScale", "")
            ' Same conversion as for curves. For example, "YScale1" gives index 0, and a
            ' non-numeric suffix gives -1.
            If IsNumeric(tIndex) = True Then nYScaleNumber = Val(tIndex)
            m_FxPageYScale.UpdatePropertyPage(nYScaleNumber - 1)
        Else
            Select Case nodeFullPath
                Case "Configuration Properties\General"
                    m_FxPageGeneral.UpdatePropertyPage()
                Case "Configuration Properties\Ruler"
                    m_FxPageRuler.UpdatePropertyPage()
                Case "Configuration Properties\Scales\General"
                    m_FxPageScaleGeneral.UpdatePropertyPage()
                ' There are only two X-scale nodes, mapped by exact path to indexes 0 and 1.
                Case "Configuration Properties\Scales\XScales\XScale1"
                    m_FxPageXScale.UpdatePropertyPage(0)
                Case "Configuration Properties\Scales\XScales\XScale2"
                    m_FxPageXScale.UpdatePropertyPage(1)
                Case "Configuration Properties\Curves\General"
                    m_FxPageCurveGeneral.UpdatePropertyPage()
                Case Else
                    'This should never hapen
            End Select
        End If
    End Sub
#End Region
#Region "Public Modules"
    ''' <summary>
    ''' Builds every page and the tree, and shows the initially selected page. It returns False if
    ''' any step throws, so the caller must check the result before showing the dialog.
    ''' </summary>
    Public Function InitializeDialog(ByVal TrendViewerCtrl As TrendViewer3.Net20.TrendViewer) As Boolean
        'Return true if inintialization went OK
        Try
            ' Prefixes the designer title.
            Me.Text = "TV.Net " & Me.Text

            ' Every page gets the same grid, colour, font and file dialogs and target control, so
            ' the pages share these objects.
            Me.m_FxPageGeneral = New CFxPageGeneral
            Me.m_FxPageGeneral.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)
            Me.m_FxPageRuler = New CFxPageRuler
            Me.m_FxPageRuler.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)
            Me.m_FxPageScaleGeneral = New CFxPageScaleGeneral
            Me.m_FxPageScaleGeneral.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)
            Me.m_FxPageXScale = New CFxPageXScale
            Me.m_FxPageXScale.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)
            Me.m_FxPageYScale = New CFxPageYScale
            Me.m_FxPageYScale.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)
            Me.m_FxPageCurveGeneral = New CFxPageCurveGeneral
            Me.m_FxPageCurveGeneral.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)
            Me.m_FxPageCurveX = New CFxPageCurveX
            Me.m_FxPageCurveX.InitializeClass(Me.C1FlexGridCtrl, Me.PropPageColorDialog, Me.PropPageFontDialog, Me.PropPageOpenFileDialog, TrendViewerCtrl)

            ' The tree is built after the scale-general and curve-general pages exist, because its
            ' node counts are read from them.
            Me.m_TreePropPage = New CTreePropPage
            Me.m_TreePropPage.InitializeClass(Me.TreeViewCtrl, Me.m_FxPageScaleGeneral.YScaleCount, Me.m_FxPageCurveGeneral.CurveCount)

            ' Fills the grid for whichever node the tree selected during its setup.
            Me.UpdatePropertyPages(Me.m_TreePropPage.CurSelectedNodeFullPath)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#End Region
#Region "Form Control Events"
    ''' <summary>
    ''' Edits on the shown page are not committed. Pages already committed through Apply or by
    ''' changing nodes stay changed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Close dialog without saving any settings
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'Save settings and close dialog
        Call AcceptCurPage()
        ' The commit comes before closing, so the shown page's edits are not lost.
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        'Save current page settings, don't close dialog
        Call AcceptCurPage()
    End Sub

    ''' <summary>
    ''' Because nothing is committed first, uncommitted grid edits are overwritten by the reload.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        'Abandon all current page settings, reload from TrendViewer
        Me.UpdatePropertyPages(Me.m_TreePropPage.CurSelectedNodeFullPath)
    End Sub

    Private Sub TreeViewCtrl_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCtrl.AfterCollapse
        Me.m_TreePropPage.ChangeCollapsedImage(e.Node)
    End Sub

    Private Sub TreeViewCtrl_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCtrl.AfterExpand
        Me.m_TreePropPage.ChangeExpandedImage(e.Node)
    End Sub

    Private Sub TreeViewCtrl_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewCtrl.BeforeExpand
        Me.m_TreePropPage.ClearArrow()
    End Sub

    ''' <summary>
    ''' AcceptCurPage dispatches on the tree's selected path, so it runs before the click is passed
    ''' to the tree. The path is read again afterwards to load the new page.
    ''' </summary>
    Private Sub TreeViewCtrl_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewCtrl.NodeMouseClick
        Dim strFullPath As String

        'Accept the current page
        Call AcceptCurPage()

        'And, change to the new node
        Me.m_TreePropPage.ChangeClickImage(e.Node)
        strFullPath = Me.m_TreePropPage.CurSelectedNodeFullPath
        Me.UpdatePropertyPages(strFullPath)
    End Sub

    Private Sub C1FlexGridCtrl_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridCtrl.BeforeEdit
        ' Passes the cell and the first image from the image list to the General page before the
        ' grid starts editing.
        Me.m_FxPageGeneral.VSFlexCtrlBeforeEdit(e.Row, e.Col, e.Cancel, Me.PropPageImageList.Images.Item(0))
    End Sub

    Private Sub C1FlexGridCtrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridCtrl.Click
        ' Keeps the row name and comment labels in step with the clicked row.
        Call UpdateComment()
    End Sub

    Private Sub C1FlexGridCtrl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridCtrl.DoubleClick
        Me.m_FxPageGeneral.VSFlexCtrlDblClick()
    End Sub

    Private Sub C1FlexGridCtrl_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGridCtrl.BeforeRowColChange
        Dim oldRng As C1.Win.C1FlexGrid.CellRange
        Dim newRng As C1.Win.C1FlexGrid.CellRange

        newRng = e.NewRange
        oldRng = e.OldRange
        ' Only the top-left cell of the old and new ranges is passed on, together with the event's
        ' Cancel flag.
        Call Me.m_FxPageGeneral.VSFlexCtrlBeforeRowColChange(oldRng.r1, oldRng.c1, newRng.r1, newRng.c1, e.Cancel)
    End Sub

    Private Sub C1FlexGridCtrl_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridCtrl.CellButtonClick
        Me.m_FxPageGeneral.VSFlexCtrlCellButtonClick(e.Row, e.Col)
    End Sub

    Private Sub C1FlexGridCtrl_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles C1FlexGridCtrl.OwnerDrawCell
        'OwnerDrawCell event handler
        Dim clrBorder As Rectangle

        clrBorder = e.Bounds
        ' Custom cell drawing is delegated entirely to the General page object.
        Me.m_FxPageGeneral.VSFlexCtrlDrawCell(sender, e)
    End Sub

    Private Sub C1FlexGridCtrl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles C1FlexGridCtrl.KeyDown
        Me.m_FxPageGeneral.VSFlexCtrlKeyDown(e.KeyCode, e.Shift)
        ' Labels are refreshed after the key is handled, because arrow keys may have moved to
        ' another row.
        Call UpdateComment()
    End Sub

    Private Sub PropPageOpenFileDialog_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PropPageOpenFileDialog.FileOk
        'Unused
    End Sub

    Private Sub C1FlexGridCtrl_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridCtrl.EnterCell
        ' Notifies the General page whenever the grid's current cell changes.
        Me.m_FxPageGeneral.VSFlexCtrlCellEnter()
    End Sub
#End Region
End Class
