' Builds and drives a property-page style TreeView: a fixed "Configuration Properties" hierarchy
' with General, Ruler and Scales branches, plus Y-scale and curve branches whose item counts can
' be rebuilt at run time. InitializeClass must be called first; it stores the control, builds the
' fixed tree with 10 Y scales and 10 curves, then rebuilds to the requested counts. An "arrow"
' marker, kept in m_ArrowNode, shows the current page by swapping image keys and is also made the
' control's selected node. The click and expand handlers move the arrow to a node's first child,
' and the CurNodeIs properties classify the arrowed node by its full path.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Public Class CTreePropPage

    ' Constants used in this sample code
    Const cStrItem As String = "Item"
    Const cStrConfigProp As String = "Configuration Properties"
    Const cStrGeneral As String = "General"
    Const cStrRuler As String = "Ruler"
    Const cStrScales As String = "Scales"
    Const cStrXScales As String = "XScales"
    Const cStrXScale As String = "XScale"
    Const cStrYScales As String = "YScales"
    Const cStrYScale As String = "YScale"
    Const cStrCurves As String = "Curves"
    ''' <summary>
    ''' cStrCurveX and cStrCurve hold the same text, so the curve folder and its numbered items both
    ''' start with "Curve".
    ''' </summary>
    Const cStrCurveX As String = "Curve"
    Const cStrCurve As String = "Curve"
    Const cStrData As String = "Data"

    ''' <summary>
    ''' Control supplied by InitializeClass; the other members assume it is set.
    ''' </summary>
    Private m_TreeView As TreeView = Nothing
    Private m_ScaleCount As Integer = 0
    ''' <summary>
    ''' Top-level node count captured once the fixed part of the tree is built.
    ''' </summary>
    Private m_YScaleStart As Integer = 0
    Private m_ScaleCurveCount As Integer = 0
    Private m_CurveCount As Integer = 0
    Private m_CurveStart As Integer = 0
    ''' <summary>
    ''' YScales folder under Scales; its children are cleared and refilled on each Y-scale rebuild.
    ''' </summary>
    Private m_NodeYScale As TreeNode = Nothing
    ''' <summary>
    ''' After a rebuild this points at the inner "Curve" folder (Curves\Curve), not at Curves
    ''' itself; Curves is reached through its Parent.
    ''' </summary>
    Private m_NodeCurves As TreeNode = Nothing
    Private m_NodeRoot As TreeNode = Nothing
    ''' <summary>
    ''' Node currently marked with the arrow image; ClearArrow resets its images but leaves this
    ''' reference in place.
    ''' </summary>
    Private m_ArrowNode As TreeNode = Nothing

    'Initializing
    Private Function CreateTreeView() As Boolean
        Try
            m_TreeView.Indent = 10
            m_TreeView.LabelEdit = False
            Return CreateTree()
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function CreateTree() As Boolean
        Try
            Dim Node As TreeNode = Nothing
            Dim xScaleNode As TreeNode = Nothing
            Dim scaleNode As TreeNode = Nothing
            Dim tempNode As TreeNode = Nothing
            Dim Count As Integer = 0
            Dim i As Integer


            ' The single top-level node; every path test below starts with its text.
            Node = m_TreeView.Nodes.Add(cStrConfigProp)
            Node.ImageKey = "folderOpened"
            Node.Expand()
            Count = Count + 1

            ' Add child nodes to the root node
            tempNode = Node.Nodes.Add(cStrGeneral)
            Count = Count + 1
            ' The root's General page starts as the arrowed, selected node.
            m_ArrowNode = tempNode
            SetArrowNodeImage()

            tempNode = Node.Nodes.Add(cStrRuler)
            Count = Count + 1

            scaleNode = Node.Nodes.Add(cStrScales)
            scaleNode.ImageKey = "folderClosed"
            Count = Count + 1

            tempNode = scaleNode.Nodes.Add(cStrGeneral)
            Count = Count + 1

            xScaleNode = scaleNode.Nodes.Add(cStrXScales)
            xScaleNode.ImageKey = "folderClosed"
            Count = Count + 1
            tempNode.Collapse()
            For i = 0 To 2 - 1
                tempNode = xScaleNode.Nodes.Add(cStrXScale & CType(i + 1, String))
                Count = Count + 1
            Next i


            ' Stored so BuildScaleCurveTree can refill this folder without searching for it.
            m_NodeYScale = scaleNode.Nodes.Add(cStrYScales)
            m_NodeYScale.ImageKey = "folderClosed"
            Count = Count + 1

            m_NodeRoot = Node

            ' Nodes.Count counts only top-level nodes, so this is 1 here.
            m_YScaleStart = m_TreeView.Nodes.Count
            'The count of xscale+yscale
            m_CurveStart = 0
            m_ScaleCurveCount = 0

            '10 YScales, 10 Curves
            BuildScaleCurveTree(10, 10)
            Return True
        Catch exp As Exception
            Return False
        End Try
    End Function

    Private Function ArrowToFirstChild(ByVal Node As TreeNode) As Boolean
        Try
            If IsNothing(Node) Then
                Return False
            End If

            ' Setting to first child
            ' Or if have no child,Setting to itself
            If Node.Nodes.Count = 0 Then
                m_ArrowNode = Node
            Else
                m_ArrowNode = Node.FirstNode
            End If

            SetArrowNodeImage()

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function SetArrowNodeImage() As Boolean
        Try
            If IsNothing(m_ArrowNode) Then
                Return False
            End If

            m_ArrowNode.ImageKey = "Arrow"
            m_ArrowNode.SelectedImageKey = "Arrow"

            ' Setting SelectedNode keeps the control's selection in step with the arrow.
            m_TreeView.SelectedNode = m_ArrowNode

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ClearArrow() As Boolean
        Try
            If IsNothing(m_ArrowNode) Then
                Return False
            End If
            ' Both keys are reset so the node looks the same whether selected or not.
            m_ArrowNode.ImageKey = "treeNothing"
            m_ArrowNode.SelectedImageKey = "treeNothing"
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function CloseFolders() As Boolean
        Try
            Dim nod As TreeNode = Nothing
            Dim Index As Integer = 0

            ' Collapse(False) collapses each node together with its children; any exception ends
            ' the loop and gives False.
            For Index = 0 To m_TreeView.Nodes(0).Nodes.Count

                nod = m_TreeView.Nodes(Index)
                nod.Collapse(False)

            Next Index

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    '****************************************Public Function*******************************
    Public ReadOnly Property CurSelectedNodeFullPath() As String
        Get
            ' Falls back to the control's selection when no arrow has been set; FullPath joins
            ' node texts with the TreeView PathSeparator, whose default "\" the path tests below
            ' depend on.
            If IsNothing(m_ArrowNode) Then
                CurSelectedNodeFullPath = m_TreeView.SelectedNode.FullPath
            Else
                CurSelectedNodeFullPath = m_ArrowNode.FullPath
            End If

        End Get
    End Property

    Public ReadOnly Property CurNodeIsGeneralPath() As Boolean
        Get
            Return CurSelectedNodeFullPath = "Configuration Properties\General"
        End Get
    End Property

    Public ReadOnly Property CurNodeIsRulerPath() As Boolean
        Get
            Return CurSelectedNodeFullPath = "Configuration Properties\Ruler"
        End Get
    End Property

    Public ReadOnly Property CurNodeIsScaleGeneralPath() As Boolean
        Get
            Return CurSelectedNodeFullPath = "Configuration Properties\Scales\General"
        End Get
    End Property

    Public ReadOnly Property CurNodeIsXScalesPath() As Boolean
        Get
            ' InStr tests for a substring, so this matches any XScale item such as
            ' "...\XScales\XScale2".
            Return InStr(CurSelectedNodeFullPath, "Configuration Properties\Scales\XScales\XScale") <> 0
        End Get
    End Property

    Public ReadOnly Property CurNodeIsYScalesPath() As Boolean
        Get
            Return InStr(CurSelectedNodeFullPath, "Configuration Properties\Scales\YScales\YScale") <> 0
        End Get
    End Property

    Public ReadOnly Property CurNodeIsCurvesGeneralPath() As Boolean
        Get
            Return CurSelectedNodeFullPath = "Configuration Properties\Curves\General"
        End Get
    End Property

    Public ReadOnly Property CurNodeIsCurveXPath() As Boolean
        Get
            ' After a rebuild curve items sit under Curves\Curve, so this prefix matches the inner
            ' Curve folder as well as items like "...\Curves\Curve\Curve3".
            Return InStr(CurSelectedNodeFullPath, "Configuration Properties\Curves\Curve") <> 0
        End Get
    End Property

    Public Function InitializeClass(ByVal TreeViewCtrl As TreeView, ByVal yScaleCount As Integer, ByVal curveCount As Integer) As Boolean
        Try
            m_TreeView = TreeViewCtrl

            Dim Ret As Boolean

            Ret = CreateTreeView()
            ' With counts 3 and 5 this replaces the default 10 Y scales with YScale1 to YScale3
            ' and rebuilds Curves with Curve1 to Curve5; an exception here is caught and yields
            ' False even when the tree itself was built.
            BuildScaleCurveTree(yScaleCount, curveCount)

            Return Ret

        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub ChangeCollapsedImage(ByVal Node As TreeNode)

        If IsNothing(Node) Then
            Exit Sub
        End If

        ' The keys name entries in the ImageList attached to the TreeView.
        Node.SelectedImageKey = "folderClosed"
        Node.ImageKey = "folderClosed"
    End Sub

    Public Sub ChangeExpandedImage(ByVal Node As TreeNode)
        If IsNothing(Node) Then
            Exit Sub
        End If

        Node.SelectedImageKey = "folderOpened"
        Node.ImageKey = "folderOpened"
        ' Expanding a folder also moves the arrow to its first child, or keeps it on the node if
        ' it has none.
        ArrowToFirstChild(Node)
    End Sub

    Public Sub ChangeClickImage(ByVal Node As TreeNode)

        If IsNothing(Node) Then
            Exit Sub
        End If

        ' The old marker is blanked before the toggle so the arrow image leaves the previously
        ' marked node.
        ClearArrow()
        If Node.IsExpanded Then
            Node.Collapse()
        Else
            Node.Expand()
        End If
        ArrowToFirstChild(Node)
    End Sub
    '****************************************end Public Function*******************************

    Public Sub BuildScaleCurveTree(ByVal yScaleCount As Integer, ByVal curveCount As Integer)
        ' Returns when neither count changed, so repeated calls with the same counts leave the
        ' tree untouched.
        If yScaleCount = m_ScaleCount And curveCount = m_CurveCount Then
            Exit Sub
        End If

        Dim i As Integer
        Dim Node As TreeNode
        ' A Y-scale change rebuilds both the Y scales and the whole Curves branch; a curve-only
        ' change just refills the curve folder.
        If m_ScaleCount <> yScaleCount Then
            'Delete all YScales and the Curves folder with its curves
            m_NodeYScale.Nodes.Clear()
            ' m_NodeCurves is the inner Curve folder, so removing its Parent drops the Curves
            ' folder with its General page and all curves; on the first build it is Nothing and
            ' this is skipped.
            If Not m_NodeCurves Is Nothing Then m_NodeCurves.Parent.Remove()

            'Add yScale
            For i = 1 To yScaleCount
                Node = m_NodeYScale.Nodes.Add(cStrYScale & CType(i, String))
            Next i
            'Dont care scaleCurveCount
            m_ScaleCount = m_TreeView.Nodes.Count - m_YScaleStart

            'add Curves
            m_NodeCurves = m_NodeRoot.Nodes.Add(cStrCurves)
            m_NodeCurves.ImageKey = "folderClosed"
            m_NodeCurves.Collapse()

            Node = m_NodeCurves.Nodes.Add(cStrGeneral)
            ' m_NodeCurves is reassigned to the inner Curve folder, which receives the numbered
            ' curves below.
            m_NodeCurves = m_NodeCurves.Nodes.Add(cStrCurve)
            m_NodeCurves.ImageKey = "folderClosed"
            m_NodeCurves.Collapse()

        Else
            ' Delete from all curves
            m_NodeCurves.Nodes.Clear()
        End If

        'Add Curve
        For i = 1 To curveCount
            ' Example: a call with an unchanged Y-scale count and curveCount 8 clears the Curve
            ' folder and then adds Curve1 to Curve8; a count of zero or less adds none.
            Node = m_NodeCurves.Nodes.Add(cStrCurve & CType(i, String))
        Next i

        'Set The Scale and curve node ref
        m_ScaleCurveCount = m_TreeView.Nodes.Count
        m_ScaleCount = yScaleCount
        m_CurveCount = curveCount
    End Sub
End Class
