#Region "Imports"

Imports System 
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing
Imports Janus.Windows.GridEX
Imports Act.UI.Core
Imports Act.Framework
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities

#End Region

Public Class formGroupCompanySearch

	Public Enum enumSelectorMode
		Groups
		Companies
	End Enum

	Public Sub New(ByVal ActManager As ActManager, ByVal SelectorMode As enumSelectorMode)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		SM = SelectorMode
		AM = ActManager

	End Sub

	Dim SM As enumSelectorMode
	Dim AM As ActManager
	Dim Gs As GroupList, Cs As CompanyList
	Public ReturnedGroups As GroupList, ReturnedCompanies As CompanyList
	Public DT As System.Data.DataTable = New DataTable

	Private Sub InitForm()
		' -----------------------------------------
		' Alles initialisieren
		' -----------------------------------------
		AM.ShowTree = False
		If SM = enumSelectorMode.Companies Then
			Me.Text = modLanguage.GetString(28)
			Me.Icon = AM.GetIconFromRessource("CompanyList.ico")
		Else
			Me.Text = modLanguage.GetString(29)
			Me.Icon = AM.GetIconFromRessource("GroupList.ico")
		End If
		cmdCancel.Text = modLanguage.GetString(5)
		cmdOK.Text = modLanguage.GetString(32)
		cmdGoToTree.Text = modLanguage.GetString(58)

		InitGrid()

		Me.Activate()
		Me.TopMost = True
		Me.TopMost = False

	End Sub

	Private Sub InitGrid()
		' -----------------------------------------
		' Grid initialisieren
		' -----------------------------------------

		DT.Columns.Add("ID", GetType(Guid))
		DT.Columns.Add("Name", GetType(String))

		Grid.DataSource = DT
		Grid.DataMember = DT.TableName
		Grid.RetrieveStructure()
		Grid.RootTable.Columns(0).Visible = False
		Grid.ColumnAutoResize = True

	End Sub

	Private Sub txtSearch_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.ButtonClick
		' -----------------------------------------
		' Suche starten
		' -----------------------------------------

		If txtSearch.Text.Trim = "" Then Exit Sub
		Search(txtSearch.Text.Trim)

	End Sub

	Private Sub Search(ByVal Value As String)
		' -----------------------------------------
		' Suche durchführen
		' -----------------------------------------

		Dim ROW As DataRow

		If SM = enumSelectorMode.Companies Then

			Dim CompLookup As Act.Framework.Lookups.CompanyLookup

			CompLookup = AM.AppFramework.Lookups.LookupCompaniesReplace(Value, Act.Framework.Lookups.OperatorEnum.StartsWith, AM.AppFramework.Companies.GetCompanyFieldDescriptor("TBL_COMPANY.NAME", True))

			Cs = CompLookup.GetCompanies(Nothing)

			DT.Clear()

			For Each oCompany As Company In Cs
				ROW = DT.NewRow
				ROW(0) = oCompany.ID
				ROW(1) = oCompany.Name
				DT.Rows.Add(ROW)
			Next

		Else

			Dim GroupLookup As Act.Framework.Lookups.GroupLookup

			GroupLookup = AM.AppFramework.Lookups.LookupGroupsReplace(Value, Act.Framework.Lookups.OperatorEnum.StartsWith, AM.AppFramework.Groups.GetGroupFieldDescriptor("TBL_GROUP.NAME", True))

			Gs = GroupLookup.GetGroups(Nothing)

			DT.Clear()

			For Each oGroup As Group In Gs
				ROW = DT.NewRow
				ROW(0) = oGroup.ID
				ROW(1) = oGroup.Name
				DT.Rows.Add(ROW)
			Next

		End If

	End Sub

	Private Sub formGroupCompanySearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		InitForm()
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		OKandClose()
	End Sub

	Private Sub OKandClose()
		' -----------------------------------------
		' Dialogresult positiv setzen und Form schliessen
		' -----------------------------------------

		Dim guids(0) As Guid

		Try
			If Not Grid.GetRow.RowType = Janus.Windows.GridEX.RowType.Record Then Exit Sub

			guids(0) = Grid.GetRow.Cells(0).Value

			If SM = enumSelectorMode.Companies Then
				ReturnedCompanies = AM.AppFramework.Companies.GetCompaniesByID(Nothing, guids)
			Else
				ReturnedGroups = AM.AppFramework.Groups.GetGroupsByID(Nothing, guids)
			End If

			AM.ShowTree = False
			Me.DialogResult = DialogResult.OK
			Me.Close()

		Catch ex As Exception
			Exit Sub
		End Try

	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		AM.ShowTree = False
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub cmdGoToTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGoToTree.Click
		AM.ShowTree = True
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub Grid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
		' -----------------------------------------
		' OK und Form schliessen
		' -----------------------------------------
		If Not Grid.GetRow.RowType = Janus.Windows.GridEX.RowType.Record Then Exit Sub

		OKandClose()

	End Sub

	Private Sub txtSearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress

		If e.KeyChar <> vbCr Then Exit Sub

		e.Handled = True

		If txtSearch.Text.Trim = "" Then Exit Sub
		Search(txtSearch.Text.Trim)

	End Sub

	Private Sub LetterSearch(ByVal Letter As String)
		' ---------------------------------------------
		' Starte Buchstabensuche
		' ---------------------------------------------
		txtSearch.Text = Letter

		Search(txtSearch.Text.Trim)
	End Sub

#Region " Die Buchstabenbuttons "

	Private Sub cmdA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdA.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub cmdB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdB.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub cmdC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdC.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub cmdD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdD.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton4.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton5.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton6.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton7.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton8.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton9.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton10.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton11.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton12.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton13.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton14.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton15.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton16.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton17.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton18.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton19.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton20.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton21.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton22.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton23.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton24.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton25.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton26.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton27.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton28.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton29.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton30.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton31.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton32.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton33.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton34.Click
		LetterSearch(sender.Text)
	End Sub

	Private Sub UiButton35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UiButton35.Click
		LetterSearch(sender.Text)
	End Sub

#End Region

End Class
