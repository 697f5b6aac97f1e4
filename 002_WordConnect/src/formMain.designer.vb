<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formMain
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

    Friend WithEvents cmdStart As Janus.Windows.EditControls.UIButton
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents optCurrentLookUp As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents optCurrentContact As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents optAllContacts As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents ProgBar As Janus.Windows.EditControls.UIProgressBar
    Friend WithEvents UiGroupBox2 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents chkAttachment As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents chkCreateHistory As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents txtRegarding As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents UiGroupBox3 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents txtTemplate As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Grid As Janus.Windows.GridEX.GridEX
    Friend WithEvents chkWithInquiry As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtGroup As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents UiButton1 As Janus.Windows.EditControls.UIButton
    Friend WithEvents lblLic As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formMain))
        Me.cmdStart = New Janus.Windows.EditControls.UIButton
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox
        Me.optCurrentContact = New Janus.Windows.EditControls.UIRadioButton
        Me.optAllContacts = New Janus.Windows.EditControls.UIRadioButton
        Me.optCurrentLookUp = New Janus.Windows.EditControls.UIRadioButton
        Me.ProgBar = New Janus.Windows.EditControls.UIProgressBar
        Me.UiGroupBox2 = New Janus.Windows.EditControls.UIGroupBox
        Me.lblGroup = New System.Windows.Forms.Label
        Me.txtGroup = New Janus.Windows.GridEX.EditControls.EditBox
        Me.chkWithInquiry = New Janus.Windows.EditControls.UICheckBox
        Me.chkAttachment = New Janus.Windows.EditControls.UICheckBox
        Me.txtRegarding = New Janus.Windows.GridEX.EditControls.EditBox
        Me.chkCreateHistory = New Janus.Windows.EditControls.UICheckBox
        Me.UiGroupBox3 = New Janus.Windows.EditControls.UIGroupBox
        Me.Grid = New Janus.Windows.GridEX.GridEX
        Me.txtTemplate = New Janus.Windows.GridEX.EditControls.EditBox
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.UiButton1 = New Janus.Windows.EditControls.UIButton
        Me.lblLic = New System.Windows.Forms.Label
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox2.SuspendLayout()
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox3.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdStart
        '
        Me.cmdStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStart.Icon = CType(resources.GetObject("cmdStart.Icon"), System.Drawing.Icon)
        Me.cmdStart.Location = New System.Drawing.Point(208, 493)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(195, 28)
        Me.cmdStart.TabIndex = 1
        Me.cmdStart.Text = "Word Erstellung starten"
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Controls.Add(Me.optCurrentContact)
        Me.UiGroupBox1.Controls.Add(Me.optAllContacts)
        Me.UiGroupBox1.Controls.Add(Me.optCurrentLookUp)
        Me.UiGroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox1.Icon = CType(resources.GetObject("UiGroupBox1.Icon"), System.Drawing.Icon)
        Me.UiGroupBox1.Location = New System.Drawing.Point(8, 6)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(400, 48)
        Me.UiGroupBox1.TabIndex = 5
        Me.UiGroupBox1.Text = "Für welche(n) Kontakt(e) ?"
        '
        'optCurrentContact
        '
        Me.optCurrentContact.Checked = True
        Me.optCurrentContact.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCurrentContact.Location = New System.Drawing.Point(10, 16)
        Me.optCurrentContact.Name = "optCurrentContact"
        Me.optCurrentContact.Size = New System.Drawing.Size(128, 23)
        Me.optCurrentContact.TabIndex = 7
        Me.optCurrentContact.TabStop = True
        Me.optCurrentContact.Text = "Aktueller Kontakt"
        '
        'optAllContacts
        '
        Me.optAllContacts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllContacts.Location = New System.Drawing.Point(262, 16)
        Me.optAllContacts.Name = "optAllContacts"
        Me.optAllContacts.Size = New System.Drawing.Size(104, 23)
        Me.optAllContacts.TabIndex = 6
        Me.optAllContacts.Text = "Alle Kontakte"
        '
        'optCurrentLookUp
        '
        Me.optCurrentLookUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCurrentLookUp.Location = New System.Drawing.Point(140, 16)
        Me.optCurrentLookUp.Name = "optCurrentLookUp"
        Me.optCurrentLookUp.Size = New System.Drawing.Size(118, 23)
        Me.optCurrentLookUp.TabIndex = 5
        Me.optCurrentLookUp.Text = "Aktuelle Suche"
        '
        'ProgBar
        '
        Me.ProgBar.Location = New System.Drawing.Point(8, 472)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(400, 16)
        Me.ProgBar.TabIndex = 16
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.Controls.Add(Me.lblGroup)
        Me.UiGroupBox2.Controls.Add(Me.txtGroup)
        Me.UiGroupBox2.Controls.Add(Me.chkWithInquiry)
        Me.UiGroupBox2.Controls.Add(Me.chkAttachment)
        Me.UiGroupBox2.Controls.Add(Me.txtRegarding)
        Me.UiGroupBox2.Controls.Add(Me.chkCreateHistory)
        Me.UiGroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox2.Icon = CType(resources.GetObject("UiGroupBox2.Icon"), System.Drawing.Icon)
        Me.UiGroupBox2.Location = New System.Drawing.Point(8, 58)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(400, 134)
        Me.UiGroupBox2.TabIndex = 17
        Me.UiGroupBox2.Text = "Protokoll-Einstellungen"
        '
        'lblGroup
        '
        Me.lblGroup.BackColor = System.Drawing.Color.Transparent
        Me.lblGroup.Location = New System.Drawing.Point(32, 104)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(72, 24)
        Me.lblGroup.TabIndex = 5
        Me.lblGroup.Text = "Gruppe :"
        '
        'txtGroup
        '
        Me.txtGroup.ButtonImage = CType(resources.GetObject("txtGroup.ButtonImage"), System.Drawing.Image)
        Me.txtGroup.ButtonStyle = Janus.Windows.GridEX.EditControls.EditButtonStyle.Image
        Me.txtGroup.Location = New System.Drawing.Point(112, 100)
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.ReadOnly = True
        Me.txtGroup.Size = New System.Drawing.Size(272, 24)
        Me.txtGroup.TabIndex = 4
        Me.txtGroup.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        '
        'chkWithInquiry
        '
        Me.chkWithInquiry.Checked = True
        Me.chkWithInquiry.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWithInquiry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWithInquiry.Location = New System.Drawing.Point(200, 24)
        Me.chkWithInquiry.Name = "chkWithInquiry"
        Me.chkWithInquiry.Size = New System.Drawing.Size(176, 23)
        Me.chkWithInquiry.TabIndex = 3
        Me.chkWithInquiry.Text = "(Mit vorheriger Nachfrage)"
        '
        'chkAttachment
        '
        Me.chkAttachment.BackColor = System.Drawing.Color.Transparent
        Me.chkAttachment.Checked = True
        Me.chkAttachment.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAttachment.Location = New System.Drawing.Point(32, 71)
        Me.chkAttachment.Name = "chkAttachment"
        Me.chkAttachment.Size = New System.Drawing.Size(352, 23)
        Me.chkAttachment.TabIndex = 2
        Me.chkAttachment.Text = "Dokument als Anlage anhängen (nur Einzelbrief)"
        '
        'txtRegarding
        '
        Me.txtRegarding.Location = New System.Drawing.Point(32, 48)
        Me.txtRegarding.Name = "txtRegarding"
        Me.txtRegarding.Size = New System.Drawing.Size(352, 22)
        Me.txtRegarding.TabIndex = 1
        Me.txtRegarding.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        '
        'chkCreateHistory
        '
        Me.chkCreateHistory.Checked = True
        Me.chkCreateHistory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateHistory.Location = New System.Drawing.Point(8, 24)
        Me.chkCreateHistory.Name = "chkCreateHistory"
        Me.chkCreateHistory.Size = New System.Drawing.Size(176, 23)
        Me.chkCreateHistory.TabIndex = 0
        Me.chkCreateHistory.Text = "Protokolleintrag erzeugen"
        '
        'UiGroupBox3
        '
        Me.UiGroupBox3.Controls.Add(Me.Grid)
        Me.UiGroupBox3.Controls.Add(Me.txtTemplate)
        Me.UiGroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox3.Icon = CType(resources.GetObject("UiGroupBox3.Icon"), System.Drawing.Icon)
        Me.UiGroupBox3.Location = New System.Drawing.Point(8, 200)
        Me.UiGroupBox3.Name = "UiGroupBox3"
        Me.UiGroupBox3.Size = New System.Drawing.Size(400, 264)
        Me.UiGroupBox3.TabIndex = 18
        Me.UiGroupBox3.Text = "Template auswählen"
        '
        'Grid
        '
        Me.Grid.AllowCardSizing = False
        Me.Grid.AllowColumnDrag = False
        Me.Grid.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.Grid.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic
        Me.Grid.GroupByBoxVisible = False
        Me.Grid.Location = New System.Drawing.Point(8, 24)
        Me.Grid.Name = "Grid"
        Me.Grid.RowHeaders = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.Grid.Size = New System.Drawing.Size(384, 200)
        Me.Grid.TabIndex = 2
        '
        'txtTemplate
        '
        Me.txtTemplate.ButtonImage = CType(resources.GetObject("txtTemplate.ButtonImage"), System.Drawing.Image)
        Me.txtTemplate.ButtonStyle = Janus.Windows.GridEX.EditControls.EditButtonStyle.Image
        Me.txtTemplate.Location = New System.Drawing.Point(8, 232)
        Me.txtTemplate.Name = "txtTemplate"
        Me.txtTemplate.ReadOnly = True
        Me.txtTemplate.Size = New System.Drawing.Size(384, 24)
        Me.txtTemplate.TabIndex = 1
        Me.txtTemplate.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.Filter = "Act-Word Datei|*.adt;*.doc;*.docx;*.dot;*.dotx"
        Me.OpenFileDialog.Title = "Bitte wählen Sie die Act! Vorlage aus"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(392, 480)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(32, 16)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Button1"
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(392, 496)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(32, 16)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "Button2"
        Me.Button2.Visible = False
        '
        'UiButton1
        '
        Me.UiButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiButton1.Icon = CType(resources.GetObject("UiButton1.Icon"), System.Drawing.Icon)
        Me.UiButton1.Location = New System.Drawing.Point(8, 493)
        Me.UiButton1.Name = "UiButton1"
        Me.UiButton1.Size = New System.Drawing.Size(195, 28)
        Me.UiButton1.TabIndex = 21
        Me.UiButton1.Text = "Word Editor"
        '
        'lblLic
        '
        Me.lblLic.BackColor = System.Drawing.Color.Transparent
        Me.lblLic.Location = New System.Drawing.Point(8, 528)
        Me.lblLic.Name = "lblLic"
        Me.lblLic.Size = New System.Drawing.Size(392, 23)
        Me.lblLic.TabIndex = 22
        Me.lblLic.Text = "..."
        '
        'formMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 544)
        Me.Controls.Add(Me.lblLic)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.UiGroupBox3)
        Me.Controls.Add(Me.UiGroupBox2)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.UiButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Word® Connect 1.58"
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox2.ResumeLayout(False)
        Me.UiGroupBox2.PerformLayout()
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox3.ResumeLayout(False)
        Me.UiGroupBox3.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
