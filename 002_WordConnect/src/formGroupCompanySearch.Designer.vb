Partial Class formGroupCompanySearch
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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents cmdCancel As Janus.Windows.EditControls.UIButton
	Friend WithEvents txtSearch As Janus.Windows.GridEX.EditControls.EditBox
	Friend WithEvents Grid As Janus.Windows.GridEX.GridEX
	Friend WithEvents cmdGoToTree As Janus.Windows.EditControls.UIButton
	Friend WithEvents cmdA As Janus.Windows.EditControls.UIButton
	Friend WithEvents cmdB As Janus.Windows.EditControls.UIButton
	Friend WithEvents cmdC As Janus.Windows.EditControls.UIButton
	Friend WithEvents cmdD As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton4 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton5 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton6 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton7 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton8 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton9 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton10 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton11 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton12 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton13 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton14 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton15 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton16 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton17 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton18 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton19 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton20 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton21 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton22 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton23 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton24 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton25 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton26 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton27 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton28 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton29 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton30 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton31 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton32 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton33 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton34 As Janus.Windows.EditControls.UIButton
	Friend WithEvents UiButton35 As Janus.Windows.EditControls.UIButton
	Friend WithEvents cmdOK As Janus.Windows.EditControls.UIButton

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(formGroupCompanySearch))
		Me.cmdCancel = New Janus.Windows.EditControls.UIButton
		Me.cmdA = New Janus.Windows.EditControls.UIButton
		Me.txtSearch = New Janus.Windows.GridEX.EditControls.EditBox
		Me.Grid = New Janus.Windows.GridEX.GridEX
		Me.cmdGoToTree = New Janus.Windows.EditControls.UIButton
		Me.cmdB = New Janus.Windows.EditControls.UIButton
		Me.cmdC = New Janus.Windows.EditControls.UIButton
		Me.cmdD = New Janus.Windows.EditControls.UIButton
		Me.UiButton4 = New Janus.Windows.EditControls.UIButton
		Me.UiButton5 = New Janus.Windows.EditControls.UIButton
		Me.UiButton6 = New Janus.Windows.EditControls.UIButton
		Me.UiButton7 = New Janus.Windows.EditControls.UIButton
		Me.UiButton8 = New Janus.Windows.EditControls.UIButton
		Me.UiButton9 = New Janus.Windows.EditControls.UIButton
		Me.UiButton10 = New Janus.Windows.EditControls.UIButton
		Me.UiButton11 = New Janus.Windows.EditControls.UIButton
		Me.UiButton12 = New Janus.Windows.EditControls.UIButton
		Me.UiButton13 = New Janus.Windows.EditControls.UIButton
		Me.UiButton14 = New Janus.Windows.EditControls.UIButton
		Me.UiButton15 = New Janus.Windows.EditControls.UIButton
		Me.UiButton16 = New Janus.Windows.EditControls.UIButton
		Me.UiButton17 = New Janus.Windows.EditControls.UIButton
		Me.UiButton18 = New Janus.Windows.EditControls.UIButton
		Me.UiButton19 = New Janus.Windows.EditControls.UIButton
		Me.UiButton20 = New Janus.Windows.EditControls.UIButton
		Me.UiButton21 = New Janus.Windows.EditControls.UIButton
		Me.UiButton22 = New Janus.Windows.EditControls.UIButton
		Me.UiButton23 = New Janus.Windows.EditControls.UIButton
		Me.UiButton24 = New Janus.Windows.EditControls.UIButton
		Me.UiButton25 = New Janus.Windows.EditControls.UIButton
		Me.UiButton26 = New Janus.Windows.EditControls.UIButton
		Me.UiButton27 = New Janus.Windows.EditControls.UIButton
		Me.UiButton28 = New Janus.Windows.EditControls.UIButton
		Me.UiButton29 = New Janus.Windows.EditControls.UIButton
		Me.UiButton30 = New Janus.Windows.EditControls.UIButton
		Me.UiButton31 = New Janus.Windows.EditControls.UIButton
		Me.UiButton32 = New Janus.Windows.EditControls.UIButton
		Me.UiButton33 = New Janus.Windows.EditControls.UIButton
		Me.UiButton34 = New Janus.Windows.EditControls.UIButton
		Me.UiButton35 = New Janus.Windows.EditControls.UIButton
		Me.cmdOK = New Janus.Windows.EditControls.UIButton
		CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
		Me.cmdCancel.Location = New System.Drawing.Point(208, 320)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(192, 24)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "Abbrechen"
		'
		'cmdA
		'
		Me.cmdA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdA.Location = New System.Drawing.Point(8, 40)
		Me.cmdA.Name = "cmdA"
		Me.cmdA.Size = New System.Drawing.Size(16, 16)
		Me.cmdA.TabIndex = 2
		Me.cmdA.Text = "A"
		Me.cmdA.UseThemes = False
		Me.cmdA.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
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
		Me.txtSearch.Location = New System.Drawing.Point(8, 8)
		Me.txtSearch.Name = "txtSearch"
		Me.txtSearch.Size = New System.Drawing.Size(576, 26)
		Me.txtSearch.TabIndex = 0
		Me.txtSearch.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
		'
		'Grid
		'
		Me.Grid.AllowCardSizing = False
		Me.Grid.AllowColumnDrag = False
		Me.Grid.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
		Me.Grid.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic
		Me.Grid.GroupByBoxVisible = False
		Me.Grid.Location = New System.Drawing.Point(8, 64)
		Me.Grid.Name = "Grid"
		Me.Grid.Size = New System.Drawing.Size(576, 248)
		Me.Grid.TabIndex = 1
		'
		'cmdGoToTree
		'
		Me.cmdGoToTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGoToTree.Icon = CType(resources.GetObject("cmdGoToTree.Icon"), System.Drawing.Icon)
		Me.cmdGoToTree.Location = New System.Drawing.Point(8, 320)
		Me.cmdGoToTree.Name = "cmdGoToTree"
		Me.cmdGoToTree.Size = New System.Drawing.Size(192, 24)
		Me.cmdGoToTree.TabIndex = 4
		Me.cmdGoToTree.Text = "Baumansicht"
		'
		'cmdB
		'
		Me.cmdB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdB.Location = New System.Drawing.Point(24, 40)
		Me.cmdB.Name = "cmdB"
		Me.cmdB.Size = New System.Drawing.Size(16, 16)
		Me.cmdB.TabIndex = 5
		Me.cmdB.Text = "B"
		Me.cmdB.UseThemes = False
		Me.cmdB.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'cmdC
		'
		Me.cmdC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdC.Location = New System.Drawing.Point(40, 40)
		Me.cmdC.Name = "cmdC"
		Me.cmdC.Size = New System.Drawing.Size(16, 16)
		Me.cmdC.TabIndex = 6
		Me.cmdC.Text = "C"
		Me.cmdC.UseThemes = False
		Me.cmdC.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'cmdD
		'
		Me.cmdD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdD.Location = New System.Drawing.Point(56, 40)
		Me.cmdD.Name = "cmdD"
		Me.cmdD.Size = New System.Drawing.Size(16, 16)
		Me.cmdD.TabIndex = 7
		Me.cmdD.Text = "D"
		Me.cmdD.UseThemes = False
		Me.cmdD.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton4
		'
		Me.UiButton4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton4.Location = New System.Drawing.Point(72, 40)
		Me.UiButton4.Name = "UiButton4"
		Me.UiButton4.Size = New System.Drawing.Size(16, 16)
		Me.UiButton4.TabIndex = 8
		Me.UiButton4.Text = "E"
		Me.UiButton4.UseThemes = False
		Me.UiButton4.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton5
		'
		Me.UiButton5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton5.Location = New System.Drawing.Point(88, 40)
		Me.UiButton5.Name = "UiButton5"
		Me.UiButton5.Size = New System.Drawing.Size(16, 16)
		Me.UiButton5.TabIndex = 9
		Me.UiButton5.Text = "F"
		Me.UiButton5.UseThemes = False
		Me.UiButton5.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton6
		'
		Me.UiButton6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton6.Location = New System.Drawing.Point(104, 40)
		Me.UiButton6.Name = "UiButton6"
		Me.UiButton6.Size = New System.Drawing.Size(16, 16)
		Me.UiButton6.TabIndex = 10
		Me.UiButton6.Text = "G"
		Me.UiButton6.UseThemes = False
		Me.UiButton6.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton7
		'
		Me.UiButton7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton7.Location = New System.Drawing.Point(120, 40)
		Me.UiButton7.Name = "UiButton7"
		Me.UiButton7.Size = New System.Drawing.Size(16, 16)
		Me.UiButton7.TabIndex = 11
		Me.UiButton7.Text = "H"
		Me.UiButton7.UseThemes = False
		Me.UiButton7.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton8
		'
		Me.UiButton8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton8.Location = New System.Drawing.Point(136, 40)
		Me.UiButton8.Name = "UiButton8"
		Me.UiButton8.Size = New System.Drawing.Size(16, 16)
		Me.UiButton8.TabIndex = 12
		Me.UiButton8.Text = "I"
		Me.UiButton8.UseThemes = False
		Me.UiButton8.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton9
		'
		Me.UiButton9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton9.Location = New System.Drawing.Point(152, 40)
		Me.UiButton9.Name = "UiButton9"
		Me.UiButton9.Size = New System.Drawing.Size(16, 16)
		Me.UiButton9.TabIndex = 13
		Me.UiButton9.Text = "J"
		Me.UiButton9.UseThemes = False
		Me.UiButton9.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton10
		'
		Me.UiButton10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton10.Location = New System.Drawing.Point(168, 40)
		Me.UiButton10.Name = "UiButton10"
		Me.UiButton10.Size = New System.Drawing.Size(16, 16)
		Me.UiButton10.TabIndex = 14
		Me.UiButton10.Text = "K"
		Me.UiButton10.UseThemes = False
		Me.UiButton10.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton11
		'
		Me.UiButton11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton11.Location = New System.Drawing.Point(184, 40)
		Me.UiButton11.Name = "UiButton11"
		Me.UiButton11.Size = New System.Drawing.Size(16, 16)
		Me.UiButton11.TabIndex = 15
		Me.UiButton11.Text = "L"
		Me.UiButton11.UseThemes = False
		Me.UiButton11.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton12
		'
		Me.UiButton12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton12.Location = New System.Drawing.Point(200, 40)
		Me.UiButton12.Name = "UiButton12"
		Me.UiButton12.Size = New System.Drawing.Size(16, 16)
		Me.UiButton12.TabIndex = 16
		Me.UiButton12.Text = "M"
		Me.UiButton12.UseThemes = False
		Me.UiButton12.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton13
		'
		Me.UiButton13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton13.Location = New System.Drawing.Point(216, 40)
		Me.UiButton13.Name = "UiButton13"
		Me.UiButton13.Size = New System.Drawing.Size(16, 16)
		Me.UiButton13.TabIndex = 17
		Me.UiButton13.Text = "N"
		Me.UiButton13.UseThemes = False
		Me.UiButton13.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton14
		'
		Me.UiButton14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton14.Location = New System.Drawing.Point(232, 40)
		Me.UiButton14.Name = "UiButton14"
		Me.UiButton14.Size = New System.Drawing.Size(16, 16)
		Me.UiButton14.TabIndex = 18
		Me.UiButton14.Text = "O"
		Me.UiButton14.UseThemes = False
		Me.UiButton14.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton15
		'
		Me.UiButton15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton15.Location = New System.Drawing.Point(248, 40)
		Me.UiButton15.Name = "UiButton15"
		Me.UiButton15.Size = New System.Drawing.Size(16, 16)
		Me.UiButton15.TabIndex = 19
		Me.UiButton15.Text = "P"
		Me.UiButton15.UseThemes = False
		Me.UiButton15.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton16
		'
		Me.UiButton16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton16.Location = New System.Drawing.Point(264, 40)
		Me.UiButton16.Name = "UiButton16"
		Me.UiButton16.Size = New System.Drawing.Size(16, 16)
		Me.UiButton16.TabIndex = 20
		Me.UiButton16.Text = "Q"
		Me.UiButton16.UseThemes = False
		Me.UiButton16.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton17
		'
		Me.UiButton17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton17.Location = New System.Drawing.Point(280, 40)
		Me.UiButton17.Name = "UiButton17"
		Me.UiButton17.Size = New System.Drawing.Size(16, 16)
		Me.UiButton17.TabIndex = 21
		Me.UiButton17.Text = "R"
		Me.UiButton17.UseThemes = False
		Me.UiButton17.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton18
		'
		Me.UiButton18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton18.Location = New System.Drawing.Point(296, 40)
		Me.UiButton18.Name = "UiButton18"
		Me.UiButton18.Size = New System.Drawing.Size(16, 16)
		Me.UiButton18.TabIndex = 22
		Me.UiButton18.Text = "S"
		Me.UiButton18.UseThemes = False
		Me.UiButton18.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton19
		'
		Me.UiButton19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton19.Location = New System.Drawing.Point(312, 40)
		Me.UiButton19.Name = "UiButton19"
		Me.UiButton19.Size = New System.Drawing.Size(16, 16)
		Me.UiButton19.TabIndex = 23
		Me.UiButton19.Text = "T"
		Me.UiButton19.UseThemes = False
		Me.UiButton19.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton20
		'
		Me.UiButton20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton20.Location = New System.Drawing.Point(328, 40)
		Me.UiButton20.Name = "UiButton20"
		Me.UiButton20.Size = New System.Drawing.Size(16, 16)
		Me.UiButton20.TabIndex = 24
		Me.UiButton20.Text = "U"
		Me.UiButton20.UseThemes = False
		Me.UiButton20.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton21
		'
		Me.UiButton21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton21.Location = New System.Drawing.Point(344, 40)
		Me.UiButton21.Name = "UiButton21"
		Me.UiButton21.Size = New System.Drawing.Size(16, 16)
		Me.UiButton21.TabIndex = 25
		Me.UiButton21.Text = "V"
		Me.UiButton21.UseThemes = False
		Me.UiButton21.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton22
		'
		Me.UiButton22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton22.Location = New System.Drawing.Point(360, 40)
		Me.UiButton22.Name = "UiButton22"
		Me.UiButton22.Size = New System.Drawing.Size(16, 16)
		Me.UiButton22.TabIndex = 26
		Me.UiButton22.Text = "W"
		Me.UiButton22.UseThemes = False
		Me.UiButton22.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton23
		'
		Me.UiButton23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton23.Location = New System.Drawing.Point(376, 40)
		Me.UiButton23.Name = "UiButton23"
		Me.UiButton23.Size = New System.Drawing.Size(16, 16)
		Me.UiButton23.TabIndex = 27
		Me.UiButton23.Text = "X"
		Me.UiButton23.UseThemes = False
		Me.UiButton23.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton24
		'
		Me.UiButton24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton24.Location = New System.Drawing.Point(392, 40)
		Me.UiButton24.Name = "UiButton24"
		Me.UiButton24.Size = New System.Drawing.Size(16, 16)
		Me.UiButton24.TabIndex = 28
		Me.UiButton24.Text = "Y"
		Me.UiButton24.UseThemes = False
		Me.UiButton24.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton25
		'
		Me.UiButton25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton25.Location = New System.Drawing.Point(408, 40)
		Me.UiButton25.Name = "UiButton25"
		Me.UiButton25.Size = New System.Drawing.Size(16, 16)
		Me.UiButton25.TabIndex = 29
		Me.UiButton25.Text = "Z"
		Me.UiButton25.UseThemes = False
		Me.UiButton25.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton26
		'
		Me.UiButton26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton26.Location = New System.Drawing.Point(424, 40)
		Me.UiButton26.Name = "UiButton26"
		Me.UiButton26.Size = New System.Drawing.Size(16, 16)
		Me.UiButton26.TabIndex = 30
		Me.UiButton26.Text = "0"
		Me.UiButton26.UseThemes = False
		Me.UiButton26.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton27
		'
		Me.UiButton27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton27.Location = New System.Drawing.Point(440, 40)
		Me.UiButton27.Name = "UiButton27"
		Me.UiButton27.Size = New System.Drawing.Size(16, 16)
		Me.UiButton27.TabIndex = 31
		Me.UiButton27.Text = "1"
		Me.UiButton27.UseThemes = False
		Me.UiButton27.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton28
		'
		Me.UiButton28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton28.Location = New System.Drawing.Point(456, 40)
		Me.UiButton28.Name = "UiButton28"
		Me.UiButton28.Size = New System.Drawing.Size(16, 16)
		Me.UiButton28.TabIndex = 32
		Me.UiButton28.Text = "2"
		Me.UiButton28.UseThemes = False
		Me.UiButton28.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton29
		'
		Me.UiButton29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton29.Location = New System.Drawing.Point(472, 40)
		Me.UiButton29.Name = "UiButton29"
		Me.UiButton29.Size = New System.Drawing.Size(16, 16)
		Me.UiButton29.TabIndex = 33
		Me.UiButton29.Text = "3"
		Me.UiButton29.UseThemes = False
		Me.UiButton29.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton30
		'
		Me.UiButton30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton30.Location = New System.Drawing.Point(488, 40)
		Me.UiButton30.Name = "UiButton30"
		Me.UiButton30.Size = New System.Drawing.Size(16, 16)
		Me.UiButton30.TabIndex = 34
		Me.UiButton30.Text = "4"
		Me.UiButton30.UseThemes = False
		Me.UiButton30.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton31
		'
		Me.UiButton31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton31.Location = New System.Drawing.Point(504, 40)
		Me.UiButton31.Name = "UiButton31"
		Me.UiButton31.Size = New System.Drawing.Size(16, 16)
		Me.UiButton31.TabIndex = 35
		Me.UiButton31.Text = "5"
		Me.UiButton31.UseThemes = False
		Me.UiButton31.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton32
		'
		Me.UiButton32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton32.Location = New System.Drawing.Point(520, 40)
		Me.UiButton32.Name = "UiButton32"
		Me.UiButton32.Size = New System.Drawing.Size(16, 16)
		Me.UiButton32.TabIndex = 36
		Me.UiButton32.Text = "6"
		Me.UiButton32.UseThemes = False
		Me.UiButton32.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton33
		'
		Me.UiButton33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton33.Location = New System.Drawing.Point(536, 40)
		Me.UiButton33.Name = "UiButton33"
		Me.UiButton33.Size = New System.Drawing.Size(16, 16)
		Me.UiButton33.TabIndex = 37
		Me.UiButton33.Text = "7"
		Me.UiButton33.UseThemes = False
		Me.UiButton33.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton34
		'
		Me.UiButton34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton34.Location = New System.Drawing.Point(552, 40)
		Me.UiButton34.Name = "UiButton34"
		Me.UiButton34.Size = New System.Drawing.Size(16, 16)
		Me.UiButton34.TabIndex = 38
		Me.UiButton34.Text = "8"
		Me.UiButton34.UseThemes = False
		Me.UiButton34.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'UiButton35
		'
		Me.UiButton35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UiButton35.Location = New System.Drawing.Point(568, 40)
		Me.UiButton35.Name = "UiButton35"
		Me.UiButton35.Size = New System.Drawing.Size(16, 16)
		Me.UiButton35.TabIndex = 39
		Me.UiButton35.Text = "9"
		Me.UiButton35.UseThemes = False
		Me.UiButton35.VisualStyle = Janus.Windows.UI.VisualStyle.OfficeXP
		'
		'cmdOK
		'
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
		Me.cmdOK.Location = New System.Drawing.Point(408, 320)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(176, 24)
		Me.cmdOK.TabIndex = 40
		Me.cmdOK.Text = "Übernehmen"
		'
		'formGroupCompanySearch
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(594, 350)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.UiButton35)
		Me.Controls.Add(Me.UiButton34)
		Me.Controls.Add(Me.UiButton33)
		Me.Controls.Add(Me.UiButton32)
		Me.Controls.Add(Me.UiButton31)
		Me.Controls.Add(Me.UiButton30)
		Me.Controls.Add(Me.UiButton29)
		Me.Controls.Add(Me.UiButton28)
		Me.Controls.Add(Me.UiButton27)
		Me.Controls.Add(Me.UiButton26)
		Me.Controls.Add(Me.UiButton25)
		Me.Controls.Add(Me.UiButton24)
		Me.Controls.Add(Me.UiButton23)
		Me.Controls.Add(Me.UiButton22)
		Me.Controls.Add(Me.UiButton21)
		Me.Controls.Add(Me.UiButton20)
		Me.Controls.Add(Me.UiButton19)
		Me.Controls.Add(Me.UiButton18)
		Me.Controls.Add(Me.UiButton17)
		Me.Controls.Add(Me.UiButton16)
		Me.Controls.Add(Me.UiButton15)
		Me.Controls.Add(Me.UiButton14)
		Me.Controls.Add(Me.UiButton13)
		Me.Controls.Add(Me.UiButton12)
		Me.Controls.Add(Me.UiButton11)
		Me.Controls.Add(Me.UiButton10)
		Me.Controls.Add(Me.UiButton9)
		Me.Controls.Add(Me.UiButton8)
		Me.Controls.Add(Me.UiButton7)
		Me.Controls.Add(Me.UiButton6)
		Me.Controls.Add(Me.UiButton5)
		Me.Controls.Add(Me.UiButton4)
		Me.Controls.Add(Me.cmdD)
		Me.Controls.Add(Me.cmdC)
		Me.Controls.Add(Me.cmdB)
		Me.Controls.Add(Me.cmdGoToTree)
		Me.Controls.Add(Me.Grid)
		Me.Controls.Add(Me.txtSearch)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdA)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "formGroupCompanySearch"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "."
		CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
