<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfrmProperties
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CfrmProperties))
        Me.TreeViewCtrl = New System.Windows.Forms.TreeView()
        Me.TreeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.lblRowName = New System.Windows.Forms.Label()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.PropPageColorDialog = New System.Windows.Forms.ColorDialog()
        Me.PropPageFontDialog = New System.Windows.Forms.FontDialog()
        Me.PropPageOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.lblRowComment = New System.Windows.Forms.Label()
        Me.TrendPictureBox = New System.Windows.Forms.PictureBox()
        Me.PropPageImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.C1FlexGridCtrl = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        CType(Me.TrendPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1FlexGridCtrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeViewCtrl
        '
        Me.TreeViewCtrl.ImageIndex = 0
        Me.TreeViewCtrl.ImageList = Me.TreeImageList
        Me.TreeViewCtrl.Location = New System.Drawing.Point(10, 11)
        Me.TreeViewCtrl.Name = "TreeViewCtrl"
        Me.TreeViewCtrl.SelectedImageIndex = 0
        Me.TreeViewCtrl.ShowLines = False
        Me.TreeViewCtrl.ShowPlusMinus = False
        Me.TreeViewCtrl.Size = New System.Drawing.Size(183, 285)
        Me.TreeViewCtrl.TabIndex = 0
        '
        'TreeImageList
        '
        Me.TreeImageList.ImageStream = CType(resources.GetObject("TreeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImageList.Images.SetKeyName(0, "treeNothing")
        Me.TreeImageList.Images.SetKeyName(1, "folderClosed")
        Me.TreeImageList.Images.SetKeyName(2, "folderOpened")
        Me.TreeImageList.Images.SetKeyName(3, "Arrow")
        '
        'lblRowName
        '
        Me.lblRowName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRowName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRowName.Location = New System.Drawing.Point(199, 248)
        Me.lblRowName.Name = "lblRowName"
        Me.lblRowName.Size = New System.Drawing.Size(437, 48)
        Me.lblRowName.TabIndex = 1
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(565, 305)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(71, 25)
        Me.cmdApply.TabIndex = 3
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(488, 305)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(71, 25)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(411, 305)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(71, 25)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Location = New System.Drawing.Point(306, 305)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(71, 25)
        Me.cmdRefresh.TabIndex = 6
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'PropPageOpenFileDialog
        '
        Me.PropPageOpenFileDialog.FileName = "OpenFileDialog"
        '
        'lblRowComment
        '
        Me.lblRowComment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRowComment.Location = New System.Drawing.Point(199, 266)
        Me.lblRowComment.Name = "lblRowComment"
        Me.lblRowComment.Size = New System.Drawing.Size(437, 30)
        Me.lblRowComment.TabIndex = 9
        '
        'TrendPictureBox
        '
        Me.TrendPictureBox.Location = New System.Drawing.Point(17, 308)
        Me.TrendPictureBox.Name = "TrendPictureBox"
        Me.TrendPictureBox.Size = New System.Drawing.Size(81, 21)
        Me.TrendPictureBox.TabIndex = 10
        Me.TrendPictureBox.TabStop = False
        '
        'PropPageImageList
        '
        Me.PropPageImageList.ImageStream = CType(resources.GetObject("PropPageImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PropPageImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PropPageImageList.Images.SetKeyName(0, "points.bmp")
        '
        'C1FlexGridCtrl
        '
        Me.C1FlexGridCtrl.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGridCtrl.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridCtrl.Location = New System.Drawing.Point(199, 14)
        Me.C1FlexGridCtrl.Name = "C1FlexGridCtrl"
        Me.C1FlexGridCtrl.NodeClosedPicture = Nothing
        Me.C1FlexGridCtrl.NodeOpenPicture = Nothing
        Me.C1FlexGridCtrl.OutlineCol = -1
        Me.C1FlexGridCtrl.Size = New System.Drawing.Size(437, 231)
        Me.C1FlexGridCtrl.TabIndex = 11
        Me.C1FlexGridCtrl.TreeColor = System.Drawing.Color.DarkGray
        '
        'CfrmProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(643, 336)
        Me.Controls.Add(Me.C1FlexGridCtrl)
        Me.Controls.Add(Me.TrendPictureBox)
        Me.Controls.Add(Me.lblRowComment)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.lblRowName)
        Me.Controls.Add(Me.TreeViewCtrl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CfrmProperties"
        Me.Text = "Properties"
        CType(Me.TrendPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1FlexGridCtrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewCtrl As System.Windows.Forms.TreeView
    Friend WithEvents lblRowName As System.Windows.Forms.Label
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents TreeImageList As System.Windows.Forms.ImageList
    Friend WithEvents PropPageColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents PropPageFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents PropPageOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblRowComment As System.Windows.Forms.Label
    Friend WithEvents TrendPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PropPageImageList As System.Windows.Forms.ImageList
    Friend WithEvents C1FlexGridCtrl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
End Class
