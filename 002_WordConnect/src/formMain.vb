''' <summary>
''' A form that runs a mail merge from a template file and can then log a history entry for each
''' contact it reached. The user picks a template from a grid or a file dialog, picks current
''' contact, current lookup or all contacts, and may pick groups. Start checks the file, passes it
''' to WM.Start, then opens the saved document, calls CreateHistory, or both, before closing.
''' CreateHistory reads WM.Contacts, WM.WDocSaveName, AM.EmbSubjects and MG, and may log on a second
''' framework through GetFramework. Load reads AM.Config into the controls and Closing writes the
''' same settings back, so the ActManager constructor must be used.
''' </summary>
Public Class formMain
    Inherits System.Windows.Forms.Form

#Region " Private Member-Variable "

    ''' <summary>
    ''' Declared WithEvents so that WM_ProgressBar receives its ProgressBar event.
    ''' </summary>
    Private WithEvents WM As WordConnectManager
    Private AM As ActManager
    ''' <summary>
    ''' Groups chosen in txtGroup_ButtonClick. CreateHistory passes them to every history it
    ''' creates; Nothing means no group.
    ''' </summary>
    Private MG As Act.Framework.Groups.GroupList = Nothing
    ''' <summary>
    ''' Created on first use by UiButton1_Click and released again in FE_CloseIt.
    ''' </summary>
    Private WithEvents FE As formEditor

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Leaves AM and WM unset, while Load and most handlers read AM, so this overload gives no
    ''' working form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal ActManager As ActManager)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AM = ActManager
        ' WM gets the same AM instance that this form reads its configuration from.
        Me.WM = New WordConnectManager(Me.AM)
    End Sub

#End Region

#Region " Form-Methoden "

    ''' <summary>
    ''' Fills the grid with one row per template file: the visible column holds the file name and
    ''' the hidden column holds the full path. A non-empty StandardTemplatePath takes priority over
    ''' the default template directory.
    ''' </summary>
    Sub RefreshFileList()
        Dim dirInfo As IO.DirectoryInfo
        Dim fileInfo As IO.FileInfo
        Dim fileRow As DataRow
        Dim fileFiles() As IO.FileInfo
        Dim fileDataTable As DataTable
        Dim directoryPath As String

        ' NEW Standardordner hinzugefügt
        If Not AM.Config.StandardTemplatePath = "" Then
            directoryPath = AM.Config.StandardTemplatePath
        Else
            directoryPath = AM.GetTemplateDirectory
        End If

        fileDataTable = New DataTable()

        ' Only the visible header changes with the language. Grid_Click reads the path by index 1,
        ' not by name.
        If Not AM.GetLanguage = enumActVersion.German Then
            fileDataTable.Columns.Add("Templates", GetType(String))
            fileDataTable.Columns.Add("Filename", GetType(String))
        Else
            fileDataTable.Columns.Add("Vorlagen", GetType(String))
            fileDataTable.Columns.Add("Filename", GetType(String))
        End If

        dirInfo = New IO.DirectoryInfo(directoryPath)
        ' GetFiles lists only the top level of the directory, so templates in subfolders are not
        ' shown.
        fileFiles = dirInfo.GetFiles()
        For Each fileInfo In fileFiles

            ' The check ignores case because the name is upper-cased first, so "Letter.DocX"
            ' matches. ".DOC" does not match a .docx file, which is why .DOCX has its own test.
            If (fileInfo.FullName.ToUpper.Trim.EndsWith(".ADT")) Or (fileInfo.FullName.ToUpper.Trim.EndsWith(".DOC")) Or (fileInfo.FullName.ToUpper.Trim.EndsWith(".DOCX")) Or (fileInfo.FullName.ToUpper.Trim.EndsWith(".DOT")) Or (fileInfo.FullName.ToUpper.Trim.EndsWith(".DOTX")) Then
                ' Files whose name begins with "~" are left out of the list.
                If Not fileInfo.Name.StartsWith("~") Then
                    fileRow = fileDataTable.NewRow()
                    fileRow(0) = fileInfo.Name
                    fileRow(1) = fileInfo.FullName
                    fileDataTable.Rows.Add(fileRow)
                End If
            End If
        Next

        'Set the DataGrid for the Binding
        Grid.DataSource = fileDataTable
        Grid.DataMember = fileDataTable.TableName
        Grid.RetrieveStructure()
        Grid.RootTable.Columns(0).FilterEditType = CType(3, Janus.Windows.GridEX.FilterEditType)
        ' The full path stays in the bound table but is hidden from view.
        Grid.RootTable.Columns(1).Visible = False
        Grid.ColumnAutoResize = True

        Grid.RootTable.SortKeys.Add(New Janus.Windows.GridEX.GridEXSortKey(Me.Grid.RootTable.Columns(0), Janus.Windows.GridEX.SortOrder.Ascending))
    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Start()
    End Sub

    ''' <summary>
    ''' Clears AM.EmbSubject and AM.EmbSubjects before every run, because CreateHistory later reads
    ''' AM.EmbSubjects once per contact. An empty or missing template path shows a message and
    ''' returns before the cursor or WM is touched.
    ''' </summary>
    Private Sub Start()
        AM.EmbSubject = ""
        AM.EmbSubjects = New ArrayList

        If Me.txtTemplate.Text = "" Then
            If AM.GetLanguage = enumActVersion.German Then
                MsgBox("Sie müssen eine Vorlage auswählen.")
            Else
                MsgBox("Please select a template.")
            End If
            Exit Sub
        End If
        Dim objInfo As New IO.FileInfo(Me.txtTemplate.Text)
        If Not objInfo.Exists Then
            If AM.GetLanguage = enumActVersion.German Then
                MsgBox("Vorlage existiert nicht.")
            Else
                MsgBox("Template don't exists.")
            End If
            Exit Sub
        End If
        ' Cleared so that a path saved by an earlier run is not opened or attached. The code below
        ' treats "" as meaning no saved document.
        Me.WM.WDocSaveName = ""
        Me.Cursor = Cursors.WaitCursor

        ' WM.Start is not called if no option is checked, but the history and ShowTimer steps
        ' below still run.
        If Me.optCurrentLookUp.Checked Then
            ' The third argument is the file name without its extension: "Brief.adt" and
            ' "Brief.docx" give "Brief". The last argument is True only when history, attachment
            ' and current contact are all selected.
            WM.Start(objInfo.FullName, enumSource.CurrentLookup, IO.Path.GetFileNameWithoutExtension(objInfo.Name), chkCreateHistory.Checked And chkAttachment.Checked And optCurrentContact.Checked)
        ElseIf Me.optAllContacts.Checked Then
            WM.Start(objInfo.FullName, enumSource.AllContacts, IO.Path.GetFileNameWithoutExtension(objInfo.Name), chkCreateHistory.Checked And chkAttachment.Checked And optCurrentContact.Checked)
        ElseIf Me.optCurrentContact.Checked Then
            WM.Start(objInfo.FullName, enumSource.CurrentContact, IO.Path.GetFileNameWithoutExtension(objInfo.Name), chkCreateHistory.Checked And chkAttachment.Checked And optCurrentContact.Checked)
        End If

        ' There are three outcomes: history after asking first, history without asking, or no
        ' history at all.
        If chkCreateHistory.Checked Then

            If chkWithInquiry.Checked Then ' mit vorheriger nachfrage

                ' Activates the host application and then toggles TopMost so that this form, and
                ' the question box it owns, come to the front.
                AM.App.Activate()

                If AM.GetLanguage = enumActVersion.German Then
                    Me.Focus()
                    TopMost = True
                    TopMost = False
                    ' Answering No skips the history. The saved document, if any, is opened
                    ' through the shell, messages are pumped 500 times and a short spin follows
                    ' before WM.ShowTimer is started.
                    If MsgBox("Protokolleintrag erstellen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                        CreateHistory()
                    Else
                        Try

                            If Not WM.WDocSaveName = "" Then
                                Process.Start(WM.WDocSaveName)
                                GC.Collect()
                                For i As Integer = 1 To 500
                                    Application.DoEvents()
                                Next
                                System.Threading.Thread.SpinWait(1000)
                            End If
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    Me.Focus()
                    TopMost = True
                    TopMost = False
                    If MsgBox("Create historyentry?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                        CreateHistory()
                    Else
                        Try

                            If Not WM.WDocSaveName = "" Then
                                Process.Start(WM.WDocSaveName)
                                GC.Collect()
                                For i As Integer = 1 To 500
                                    Application.DoEvents()
                                Next
                            End If
                            ' Unlike the German branch, the spin wait here runs even when there is
                            ' no saved document.
                            System.Threading.Thread.SpinWait(1000)
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                            WM.ShowTimer.Start()
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Else ' ohne nachfrage erstellen

                CreateHistory()
            End If

        Else ' Einfach nur in Word öffnen
            ' Without a history request the saved document is not opened here; only WM.ShowTimer
            ' is started.
            WM.ShowTimer.Start()
            WM.ShowTimer.Start()
            WM.ShowTimer.Start()
            WM.ShowTimer.Start()
            WM.ShowTimer.Start()
            WM.ShowTimer.Start()

        End If
        ' Reached on every path that passed validation: the progress bar is reset and the form
        ' closes.
        Me.ProgBar.Value = 0

        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub


    Private Sub CreateHistory()
        ' Das eingangsprotokoll ausfüllen
        Dim NewHistory As Act.Framework.Histories.History
        Dim MType As Act.Framework.Histories.HistoryType
        Dim objInfo As New IO.FileInfo(Me.txtTemplate.Text)
        ' Used as the subject for every history, unless AM.EmbSubjects has entries, which then
        ' replace it per contact.
        Dim Betreff As String = Me.txtRegarding.Text.Trim

        Dim A As Act.Framework.SupplementalFiles.Attachment

        Try
            ' An attachment is made only in current-contact mode with the box checked. It is built
            ' from WM.WDocSaveName and named after the template without its extension. Any
            ' exception leaves A as Nothing, and the histories are still written.
            If (Me.chkAttachment.Checked) And (Me.optCurrentContact.Checked) Then
                A = AM.AppFramework.SupplementalFileManager.CreateAttachment(Act.Framework.SupplementalFiles.AttachmentMate.History, WM.WDocSaveName, IO.Path.GetFileNameWithoutExtension(objInfo.Name), False)
            Else
                A = Nothing
            End If
        Catch ex As Exception
            A = Nothing
        End Try

        For Each MType In AM.AppFramework.Histories.GetHistoryTypes
            ' Only history type ID 5 is taken. The check further down skips creating histories
            ' when the database has no such type.
            If MType.HistoryTypeId = 5 Then
                Exit For
            End If
        Next
        ' If no type matches, the loop variable keeps the last type it enumerated, so it is
        ' cleared here. With an empty type list it is already Nothing.
        If Not MType Is Nothing AndAlso MType.HistoryTypeId <> 5 Then MType = Nothing

        Dim fw As Act.Framework.ActFramework
        ' TakeNormalFramework selects the running framework. Otherwise a separate logon is made,
        ' and only that one is logged off further down.
        If AM.Config.TakeNormalFramework = True Then
            fw = AM.AppFramework
        Else
            fw = GetFramework()
        End If

        ' With And, fw.IsLoggedOn is evaluated even when MType is Nothing.
        If Not MType Is Nothing And fw.IsLoggedOn Then

            Me.WM_ProgressBar(0)

            ' Count is the 1-based position of the contact, Cent is the percentage to show, and
            ' CentOld is the last percentage sent to the bar.
            Dim Cent As Integer = 0, CentOld As Integer = 0, Count As Integer = 0

            For Each contact As Act.Framework.Contacts.Contact In WM.Contacts

                Count = Count + 1

                ' Percent is Count divided by one hundredth of the total. With 250 contacts,
                ' CLng(2.5) rounds to 2, so contact 120 shows 60 and contact 250 would give 125,
                ' which is capped at 100. With fewer than 100 contacts the bar stays at 0 until
                ' the final 100.
                If WM.Contacts.Count \ 100 <> 0 Then
                    Cent = CInt(Count \ CLng(WM.Contacts.Count / 100))
                    If Cent > 100 Then
                        Cent = 100
                    End If
                Else
                    Cent = 0
                End If

                ' The bar is updated only when the value changes, which limits the DoEvents calls
                ' in WM_ProgressBar.
                If CentOld <> Cent Then
                    WM_ProgressBar(Cent)
                    CentOld = Cent
                End If

                ' Subjects are paired with contacts by position, so a non-empty list needs at
                ' least as many entries as WM.Contacts.
                If AM.EmbSubjects.Count > 0 Then
                    Betreff = CStr(AM.EmbSubjects(Count - 1))
                End If

                Dim Comp As Act.Framework.Companies.CompanyList = Nothing

                Try
                    Comp = Nothing
                    ' The linked company is looked up only when the contact's Company text is
                    ' empty. A failed lookup leaves Comp as Nothing.
                    If contact.Company = "" Then
                        Comp = AM.AppFramework.Companies.GetCompanyAsCompanyList(AM.AppFramework.Contacts.GetLinkedCompany(contact))
                    End If
                Catch ex As Exception
                End Try

                ' Each history gets the single contact, the selected groups, the company found
                ' above, type ID 5, Now as both start and end, the subject, empty details and the
                ' attachment A.
                NewHistory = fw.Histories.CreateHistory(AM.AppFramework.Contacts.GetContactAsContactList(contact), Me.MG, Comp, Guid.Empty, MType, False, Now, Now, Betreff, "", A)

                Dim Attachment As String = CStr(AM.nz(NewHistory.AttachmentFileName, ""))

                NewHistory = Nothing
                ' A is cleared after the first contact, so only the first history created carries
                ' the attachment.
                A = Nothing

                GC.Collect()
                For i As Integer = 1 To 500
                    Application.DoEvents()
                Next
                System.Threading.Thread.SpinWait(1000)

                ' When the new history has an attachment file name, that file is opened through
                ' the shell.
                If Not Attachment = "" Then
                    Process.Start(Attachment)
                End If

            Next

        End If

        If AM.Config.TakeNormalFramework = False Then
            fw.LogOff()
        End If

        ' The bar is set to 100 even when no history was written.
        Me.WM_ProgressBar(100)

        AM.RefreshCurrentView()

        WM.ShowTimer.Start()
        WM.ShowTimer.Start()
        WM.ShowTimer.Start()
        WM.ShowTimer.Start()
        WM.ShowTimer.Start()
        WM.ShowTimer.Start()

    End Sub

    ''' <summary>
    ''' Logs on a new framework as the current user, on the current host and database, separately
    ''' from AM.AppFramework. The caller logs it off afterwards.
    ''' </summary>
    Private Function GetFramework() As Act.Framework.ActFramework

        Dim ActFramework As New Act.Framework.ActFramework
        ' The loop ends on a successful logon. Each failure asks for a password, stores it
        ' through Config, and tries again. An empty or cancelled input ends it without a logon,
        ' and CreateHistory then writes no entries.
        While Not ActFramework.IsLoggedOn
            ' The password is read from Config, keyed by the user's logon name, on every pass, so
            ' a newly entered password is used on the next try.
            Dim PassWord As String = AM.Config.ReadUserPassword(AM.AppFramework.CurrentUser.UserLogOn)

            ' Logon exceptions are swallowed; failure is detected through IsLoggedOn below.
            Try
                ActFramework.LogOn(AM.AppFramework.CurrentUser.UserLogOn, PassWord, AM.AppFramework.CurrentHost, AM.AppFramework.CurrentDatabase)
            Catch ex As Exception
            End Try

            If Not ActFramework.IsLoggedOn Then
                EnterPassword()
                If AM.Config.ReadUserPassword(AM.AppFramework.CurrentUser.UserLogOn) = "" Then Exit While
            End If

        End While

        Return ActFramework

    End Function

    Private Sub EnterPassword()
        Dim PW As String
        If AM.GetLanguage = enumActVersion.German Then
            PW = InputBox("Bitte geben Sie Ihr Act7 Passwort ein" & vbLf & "(Wird für das Anlegen der Protokolle benötigt.).", "Word Connect")
        Else
            PW = InputBox("Please enter your Act7 password" & vbLf & "(Will be used for creating the history entries).", "Word Connect")
        End If
        ' The entry is stored even when it is empty, and GetFramework reads it back to decide
        ' whether to try again.
        AM.Config.WriteUserPassword(AM.AppFramework.CurrentUser.UserLogOn, PW)
    End Sub

    ''' <summary>
    ''' Handles WM's event and is also called directly by CreateHistory. Percent must lie within the
    ''' bar's Minimum and Maximum, otherwise setting Value throws. DoEvents lets the bar repaint
    ''' during long loops.
    ''' </summary>
    Private Sub WM_ProgressBar(ByVal Percent As Integer) Handles WM.ProgressBar
        Me.ProgBar.Value = Percent
        Application.DoEvents()
    End Sub


#End Region

#Region " Button-Events "
    Private Sub txtTemplate_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTemplate.ButtonClick
        ChooseFile()
    End Sub
#End Region

#Region " File-Dialog "

    ''' <summary>
    ''' Uses the same directory rule as RefreshFileList. A cancelled dialog leaves txtTemplate
    ''' unchanged.
    ''' </summary>
    Private Sub ChooseFile()

        If Not AM.Config.StandardTemplatePath = "" Then
            Me.OpenFileDialog.InitialDirectory = AM.Config.StandardTemplatePath
        Else
            OpenFileDialog.InitialDirectory = AM.GetTemplateDirectory
        End If
        If OpenFileDialog.ShowDialog = DialogResult.OK Then
            Me.txtTemplate.Text = OpenFileDialog.FileName
        End If

    End Sub
#End Region

#Region " Form-Events "

    Private Sub formMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim LicString As String

        If Not AM.gLicenser.Licensed Then
            Me.Text += " (DEMO)"
            LicString = "(DEMO)"
            Me.lblLic.ForeColor = Color.Red
        Else
            ' "#$#" is a placeholder that is replaced below with a singular or plural seat word,
            ' for example "Name - (3 seats)".
            LicString = AM.gLicenser.KeyData.Name1 & " - (" & AM.gLicenser.KeyData.Licenses & " #$#)"
        End If

        Language = "D"
        If Not AM.GetLanguage = enumActVersion.German Then
            Language = "E"
            optAllContacts.Text = "All contacts"
            optCurrentContact.Text = "Current contact"
            optCurrentLookUp.Text = "Current lookup"
            chkAttachment.Text = "Attach document (only single document)"
            chkCreateHistory.Text = "Create history entry"
            chkWithInquiry.Text = "(With inquiry)"
            cmdStart.Text = "Start word mail merge"
            UiGroupBox1.Text = "Which contact(s)?"
            UiGroupBox2.Text = "History settings"
            UiGroupBox3.Text = "Choose template"
            OpenFileDialog.Title = "Please choose an Act! template"
            Me.OpenFileDialog.Filter = "Act-Word file|*.adt;*.doc;*.docx;*.dot;*.dotx"
            Me.lblGroup.Text = "Group:"
            If Not LicString.IndexOf("NFR") = -1 Then Me.Text += " - (License not for resale)"
            Me.lblLic.Text = "Licensed to: " & LicString.Replace("#$#", CStr(IIf(AM.gLicenser.KeyData.Licenses = 1, "seat", "seats")))
        Else
            If Not LicString.IndexOf("NFR") = -1 Then Me.Text += " - (Lizenz nicht zum Weiterverkauf bestimmt)"
            Me.lblLic.Text = "Lizenziert für: " & LicString.Replace("#$#", CStr(IIf(AM.gLicenser.KeyData.Licenses = 1, "Platz", "Plätze")))
        End If

        ' The configuration must be read before the option and checkbox values below are applied
        ' from it.
        AM.Config.ReadConfig()

        ' 0, 1 and 2 map to current contact, current lookup and all contacts, the same mapping
        ' formMain_Closing writes. Any other value leaves the designer defaults.
        Select Case AM.Config.OptContacts
            Case 0
                Me.optCurrentContact.Checked = True
            Case 1
                Me.optCurrentLookUp.Checked = True
            Case 2
                Me.optAllContacts.Checked = True
            Case Else
        End Select


        Me.chkAttachment.Checked = AM.Config.Attached
        Me.chkCreateHistory.Checked = AM.Config.WithHistory
        Me.chkWithInquiry.Checked = AM.Config.WithInquiry

        ' The template dialog can open before the grid is filled.
        If AM.Config.ShowTemplateDialog Then
            Me.ChooseFile()
        End If

        ' Liste updaten
        Me.RefreshFileList()
    End Sub

    ''' <summary>
    ''' All three option handlers enable the attachment box only in current-contact mode, matching
    ''' the check in CreateHistory.
    ''' </summary>
    Private Sub optCurrentLookUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCurrentLookUp.CheckedChanged
        chkAttachment.Enabled = optCurrentContact.Checked
    End Sub

    Private Sub optCurrentContact_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCurrentContact.CheckedChanged
        chkAttachment.Enabled = optCurrentContact.Checked
    End Sub

    Private Sub optAllContacts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllContacts.CheckedChanged
        chkAttachment.Enabled = optCurrentContact.Checked
    End Sub

    ''' <summary>
    ''' Copies the hidden full path of the current row into txtTemplate. Any exception leaves the
    ''' text unchanged.
    ''' </summary>
    Private Sub Grid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid.Click
        Try
            txtTemplate.Text = CStr(Grid.GetValue(1))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' If no option is checked, OptContacts keeps its previous value. The settings are written back
    ''' on every close, including the close at the end of Start.
    ''' </summary>
    Private Sub formMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.optCurrentContact.Checked Then
            AM.Config.OptContacts = 0
        End If

        If Me.optCurrentLookUp.Checked Then
            AM.Config.OptContacts = 1
        End If

        If Me.optAllContacts.Checked Then
            AM.Config.OptContacts = 2
        End If
        AM.Config.Attached = Me.chkAttachment.Checked
        AM.Config.WithHistory = Me.chkCreateHistory.Checked
        AM.Config.WithInquiry = Me.chkWithInquiry.Checked

        AM.Config.WriteConfig()
    End Sub

#End Region

    ''' <summary>
    ''' The search dialog is shown first. If it is not confirmed, the tree selector appears when
    ''' AM.ShowTree is set; otherwise the selection is cleared. A cancelled tree selector keeps the
    ''' previous MG.
    ''' </summary>
    Private Sub txtGroup_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroup.ButtonClick
        Dim GS As New formGroupCompanySearch(Me.AM, formGroupCompanySearch.enumSelectorMode.Groups)
        If GS.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.MG = GS.ReturnedGroups
        Else
            If AM.ShowTree = True Then
                Dim GST As New formGroupCompanySelector(Me.AM, formGroupCompanySelector.enumSelectorMode.Groups)
                AM.App.Activate()
                If GST.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Try
                        Me.MG = GST.ReturnedGroups
                    Catch ex As Exception
                    End Try

                End If
            Else
                Me.MG = Nothing
                Me.txtGroup.Text = ""
            End If
        End If

        Try

            ' The text lists group names, each followed by ";", and stops once it passes 60
            ' characters. MG still holds every selected group.
            If Not Me.MG Is Nothing Then

                Me.txtGroup.Text = ""

                For Each G As Act.Framework.Groups.Group In Me.MG
                    Me.txtGroup.Text += G.Name & ";"
                    If Me.txtGroup.Text.Length > 60 Then
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    End Sub

#Region "WORD EDITOR"
    ''' <summary>
    ''' Releasing the editor makes the next click build a new one with the current template path.
    ''' </summary>
    Private Sub FE_CloseIt() Handles FE.CloseIt
        FE.Close()
        FE = Nothing
    End Sub

    ''' <summary>
    ''' An existing editor is shown again as it is; the template path is only read when the editor
    ''' is created.
    ''' </summary>
    Private Sub UiButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton1.Click
        If FE Is Nothing Then
            FE = New formEditor(AM, txtTemplate.Text)
            FE.Show()
        Else
            FE.Show()
        End If
    End Sub
#End Region

    Private Sub txtRegarding_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtRegarding.KeyDown

    End Sub

    ''' <summary>
    ''' When KeyStart is enabled, Enter in the subject box runs Start, and Handled stops the
    ''' character from reaching the box.
    ''' </summary>
    Private Sub txtRegarding_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRegarding.KeyPress
        If AM.Config.KeyStart Then
            Select Case e.KeyChar
                Case vbCr
                    Start()
                    e.Handled = True
            End Select
        End If
    End Sub
End Class
