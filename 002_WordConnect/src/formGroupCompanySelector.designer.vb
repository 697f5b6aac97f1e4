<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formGroupCompanySelector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Tree As PureComponents.TreeView.TreeView
    Friend WithEvents cmdOK As Janus.Windows.EditControls.UIButton
    Friend WithEvents cmdCancel As Janus.Windows.EditControls.UIButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ImageList As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ContextMenuStrings1 As PureComponents.TreeView.ContextMenuStrings = New PureComponents.TreeView.ContextMenuStrings
        Dim TreeViewStyle1 As PureComponents.TreeView.TreeViewStyle = New PureComponents.TreeView.TreeViewStyle
        Dim NodeStyle1 As PureComponents.TreeView.NodeStyle = New PureComponents.TreeView.NodeStyle
        Dim CheckBoxStyle1 As PureComponents.TreeView.CheckBoxStyle = New PureComponents.TreeView.CheckBoxStyle
        Dim ExpandBoxStyle1 As PureComponents.TreeView.ExpandBoxStyle = New PureComponents.TreeView.ExpandBoxStyle
        Dim NodeTooltipStyle1 As PureComponents.TreeView.NodeTooltipStyle = New PureComponents.TreeView.NodeTooltipStyle
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(formGroupCompanySelector))
        Me.Tree = New PureComponents.TreeView.TreeView
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdOK = New Janus.Windows.EditControls.UIButton
        Me.cmdCancel = New Janus.Windows.EditControls.UIButton
        Me.txtSearch = New Janus.Windows.GridEX.EditControls.EditBox
        CType(Me.Tree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tree
        '
        Me.Tree.AllowAdding = False
        Me.Tree.AllowArranging = False
        Me.Tree.AllowDeleting = False
        Me.Tree.AllowEditing = False
        Me.Tree.AutoDragDrop = False
        Me.Tree.BackColor = System.Drawing.Color.White
        Me.Tree.CheckBoxes = True
        Me.Tree.ContextMenuArranging = False
        Me.Tree.ContextMenuEditing = False
        ContextMenuStrings1.AddNode = "Add Node"
        ContextMenuStrings1.Collapse = "Collapse"
        ContextMenuStrings1.Copy = "Copy"
        ContextMenuStrings1.DeleteNode = "Delete Node"
        ContextMenuStrings1.EditNode = "Edit Node"
        ContextMenuStrings1.Expand = "Expand"
        ContextMenuStrings1.LoadXml = "Load Xml..."
        ContextMenuStrings1.MoveBottom = "Move Bottom"
        ContextMenuStrings1.MoveDown = "Move Down"
        ContextMenuStrings1.MoveLeft = "Move Left"
        ContextMenuStrings1.MoveRight = "Move Right"
        ContextMenuStrings1.MoveTop = "Move Top"
        ContextMenuStrings1.MoveUp = "Move Up"
        ContextMenuStrings1.Paste = "Paste"
        ContextMenuStrings1.SaveXml = "Save Xml..."
        Me.Tree.ContextMenuStrings = ContextMenuStrings1
        Me.Tree.ContextMenuXmlOperations = False
        Me.Tree.ExpandOnDblClick = True
        Me.Tree.Flags = True
        Me.Tree.HideSelection = False
        Me.Tree.ImageList = Me.ImageList
        Me.Tree.LabelEdit = False
        Me.Tree.Location = New System.Drawing.Point(8, 8)
        Me.Tree.Multiline = True
        Me.Tree.Name = "Tree"
        Me.Tree.NodeAutoNumbering = False
        Me.Tree.PathSeparator = "\"
        Me.Tree.SelectionMode = PureComponents.TreeView.SelectionMode.Normal
        Me.Tree.Size = New System.Drawing.Size(368, 360)
        Me.Tree.Sorted = False
        TreeViewStyle1.AutoCollapse = False
        TreeViewStyle1.BackColor = System.Drawing.Color.White
        TreeViewStyle1.BorderColor = System.Drawing.Color.RoyalBlue
        TreeViewStyle1.BorderStyle = PureComponents.TreeView.BorderStyle.Solid
        TreeViewStyle1.FadeColor = System.Drawing.Color.LightSteelBlue
        TreeViewStyle1.FillStyle = PureComponents.TreeView.FillStyle.VerticalFading
        TreeViewStyle1.FlashColor = System.Drawing.Color.Red
        TreeViewStyle1.FullRowSelect = True
        TreeViewStyle1.HighlightSelectedPath = False
        TreeViewStyle1.LineColor = System.Drawing.Color.Gray
        TreeViewStyle1.LineStyle = PureComponents.TreeView.LineStyle.Solid
        TreeViewStyle1.NodeSpaceHorizontal = 10
        TreeViewStyle1.NodeSpaceVertical = 0
        CheckBoxStyle1.BackColor = System.Drawing.Color.White
        CheckBoxStyle1.BorderColor = System.Drawing.Color.Navy
        CheckBoxStyle1.BorderStyle = PureComponents.TreeView.CheckBoxBorderStyle.Solid
        CheckBoxStyle1.CheckColor = System.Drawing.Color.LimeGreen
        CheckBoxStyle1.HoverBackColor = System.Drawing.Color.DarkOrange
        CheckBoxStyle1.HoverBorderColor = System.Drawing.Color.Navy
        CheckBoxStyle1.HoverCheckColor = System.Drawing.Color.LimeGreen
        NodeStyle1.CheckBoxStyle = CheckBoxStyle1
        ExpandBoxStyle1.BackColor = System.Drawing.Color.SkyBlue
        ExpandBoxStyle1.BorderColor = System.Drawing.Color.Black
        ExpandBoxStyle1.ForeColor = System.Drawing.Color.Black
        ExpandBoxStyle1.Shape = PureComponents.TreeView.ExpandBoxShape.Rectangle
        NodeStyle1.ExpandBoxStyle = ExpandBoxStyle1
        NodeStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        NodeStyle1.ForeColor = System.Drawing.Color.Black
        NodeStyle1.HoverBackColor = System.Drawing.Color.Moccasin
        NodeStyle1.HoverForeColor = System.Drawing.Color.Black
        NodeStyle1.Parent = Nothing
        NodeStyle1.SelectedBackColor = System.Drawing.Color.CornflowerBlue
        NodeStyle1.SelectedBorderColor = System.Drawing.Color.RoyalBlue
        NodeStyle1.SelectedFillStyle = PureComponents.TreeView.FillStyle.Solid
        NodeStyle1.SelectedForeColor = System.Drawing.Color.Black
        NodeTooltipStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        NodeTooltipStyle1.BorderColor = System.Drawing.Color.RosyBrown
        NodeTooltipStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        NodeTooltipStyle1.ForeColor = System.Drawing.Color.Black
        NodeStyle1.TooltipStyle = NodeTooltipStyle1
        NodeStyle1.UnderlineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        NodeStyle1.UnderlineStyle = PureComponents.TreeView.UnderlineStyle.Hover
        TreeViewStyle1.NodeStyle = NodeStyle1
        TreeViewStyle1.ShowLines = True
        TreeViewStyle1.ShowPlusMinus = True
        TreeViewStyle1.ShowSubitemsIndicator = True
        TreeViewStyle1.TrackNodeHover = False
        Me.Tree.Style = TreeViewStyle1
        Me.Tree.TabIndex = 0
        Me.Tree.TooltipPopDelay = 1500
        Me.Tree.Tooltips = True
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.Location = New System.Drawing.Point(200, 408)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(176, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "Übernehmen"
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
        Me.cmdCancel.Location = New System.Drawing.Point(8, 408)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(180, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Abbrechen"
        '
        'txtSearch
        '
        Me.txtSearch.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtSearch.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtSearch.AutoSize = False
        Me.txtSearch.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ButtonImage = CType(resources.GetObject("txtSearch.ButtonImage"), System.Drawing.Image)
        Me.txtSearch.ButtonImageSize = New System.Drawing.Size(16, 16)
        Me.txtSearch.ButtonStyle = Janus.Windows.GridEX.EditControls.EditButtonStyle.Image
        Me.txtSearch.Location = New System.Drawing.Point(8, 374)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(368, 26)
        Me.txtSearch.TabIndex = 3
        Me.txtSearch.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        '
        'formGroupCompanySelector
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 440)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Tree)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formGroupCompanySelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Tree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtSearch As Janus.Windows.GridEX.EditControls.EditBox
End Class
