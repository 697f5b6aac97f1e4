' Runs a field picker next to a Word session: on load it lists the Act contact fields in a grid,
' starts Word with a blank document or the given template, and polls Word every half second.
' Double-clicking a grid row passes a display text and a DOCVARIABLE field code to WordManager for
' insertion. The poll shows the form only while the Word document is in front, and raises CloseIt
' once Word is gone. Init must run before the timer starts, because each tick reads WM.
Option Explicit On

Imports Act.Shared
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.MutableEntities
Imports Act.UI
Imports Act.UI.WindowsForms
Imports Act.UI.WindowsForms.BaseForms
Imports Janus.Windows.GridEX


Public Class formEditor

	Public Delegate Sub CloseItEventHandler()

#Region " Events "

	Public Event CloseIt As CloseItEventHandler

#End Region

#Region " API "

	Private Declare Function GetForegroundWindow Lib "user32" _
		() As Integer
	Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" _
		(ByVal hwnd As Integer, _
		ByVal lpString As System.Text.StringBuilder, _
		ByVal cch As Integer) As Integer

#End Region

#Region " Fields "

	Private AM As ActManager
	Private TemplatePath As String
	Private DT As DataTable
	Private row As DataRow
	Private WM As WordConnect.WordManager

#End Region

#Region " Construction "

	''' <summary>
	''' An empty Template string makes Init create a blank document instead of loading a template.
	''' </summary>
	Public Sub New(ByVal ActManager As ActManager, ByVal Template As String)
		' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
		AM = ActManager
		TemplatePath = Template
	End Sub

	Private Sub formEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		' Only non-German installs get these English captions; otherwise the texts set in
		' InitializeComponent remain.
		If (AM.GetLanguage <> enumActVersion.German) Then
			Me.optContact.Text = "Contact"
			Me.optLabel.Text = "Label"
			Me.optMyRecord.Text = "My record"
			Me.Label1.Text = "Please doubleclick to insert field"
		End If

		Init()

		' The timer is created after Init, so the first tick already finds WM set.
		Timer = New System.Windows.Forms.Timer()
		Timer.Interval = 500
		Timer.Enabled = True
		Timer.Start()
	End Sub

#End Region

#Region " Properties "
#End Region

#Region " Methods "

	Private Sub Init()
		FillGrid()
		WM = New WordManager
		WM.CreateWord()
		If (TemplatePath = "") Then
			WM.CreateNewDocument()
		Else
			WM.LoadTemplate(TemplatePath)
		End If
		WM.ShowWord()
	End Sub

	Private Sub FillGrid()
		DT = New DataTable("Fields")
		DT.Columns.Add("DisplayName", GetType(String))
		DT.Columns.Add("RealName", GetType(String))
        For Each Fld As ContactFieldDescriptor In AM.AppFramework.Contacts.GetFieldDescriptors
            ' Licensed installs list every field; unlicensed ones list only fields whose display
            ' name starts with A, E, I, O, U or K.
            If (AM.gLicenser.Licensed Or (Fld.DisplayName.StartsWith("A") Or Fld.DisplayName.StartsWith("E") Or Fld.DisplayName.StartsWith("I") Or Fld.DisplayName.StartsWith("O") Or Fld.DisplayName.StartsWith("U") Or Fld.DisplayName.StartsWith("K"))) Then
			row = DT.NewRow()

            row.Item("DisplayName") = Fld.DisplayName
            ' RealName is hidden in the grid but supplies the internal name used in the field
            ' code.
            row.Item("RealName") = Fld.Name
			DT.Rows.Add(row)
            End If
		Next

		With Grid
			.DataSource = DT
			.DataMember = DT.TableName
			.RetrieveStructure()
			.RootTable.Columns("RealName").Visible = False
			.RootTable.SortKeys.Add(New GridEXSortKey(Grid.RootTable.Columns("DisplayName"), Janus.Windows.GridEX.SortOrder.Ascending))
			If (AM.GetLanguage = enumActVersion.German) Then
				.RootTable.Columns("DisplayName").Caption = "Feldname"
			Else
				.RootTable.Columns("DisplayName").Caption = "Fieldname"
			End If
			.ColumnAutoResize = True
			.MoveFirst()
		End With
	End Sub

	Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Grid.DoubleClick
		Dim FieldDisp As String
		Dim FieldReal As String
		Try
			With Grid
				' Only record rows insert a field; double-clicks on other row types do nothing.
				If (.GetRow.RowType = RowType.Record) Then
					If (optContact.Checked) Then
						' For a display name "City" with internal name "City", this yields
						' "<City>" and " DOCVARIABLE [ACTFIELD]City \* MERGEFORMAT"; the label and
						' my-record options add "L:" or "MY:" after the bracket and after
						' [ACTFIELD].
						FieldDisp = "<" & .GetRow.Cells("DisplayName").Value & ">"
						FieldReal = " DOCVARIABLE [ACTFIELD]" & .GetRow.Cells("RealName").Value & " \* MERGEFORMAT"
					ElseIf (optLabel.Checked) Then
						FieldDisp = "<L:" & .GetRow.Cells("DisplayName").Value & ">"
						FieldReal = " DOCVARIABLE [ACTFIELD]L:" & .GetRow.Cells("RealName").Value & " \* MERGEFORMAT"
					ElseIf (optMyRecord.Checked) Then
						FieldDisp = "<MY:" & .GetRow.Cells("DisplayName").Value & ">"
						FieldReal = " DOCVARIABLE [ACTFIELD]MY:" & .GetRow.Cells("RealName").Value & " \* MERGEFORMAT"
					End If

					WM.InsertField(FieldDisp, FieldReal)
				End If
			End With
		Catch ex As Exception
			' Any failure is shown in a message box, and no field is inserted.
			MsgBox("### -> " & ex.Message)
		End Try
	End Sub

	Private WithEvents Timer As System.Windows.Forms.Timer

	Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
		' Stopping first keeps a slow Word call from overlapping the next tick.
		Timer.Stop()
		Try
			' The foreground caption test also matches this form's own text, so the picker stays
			' visible while the user is clicking in it.
			If (
					(WM.WDoc.Windows(1).Active) And _
					(WM.WDoc.Windows(1).Visible) And _
					(WM.WDoc.Windows(1).WindowState <> 2) And _
					((Not (CurrentCaption.IndexOf("Word") = -1)) Or (CurrentCaption = (WM.WDoc.Name & " - " & WM.WDoc.Application.Name)) Or (Me.CurrentCaption = Me.Text))) Then
				Me.Visible = True
			Else
				Me.Visible = False
			End If
		Catch ex As Exception
		End Try

		' A separate Try lets a failed visibility check still reach the Word existence check.
		Try
			If (Not (WM.WordExists())) Then
				' Whoever handles CloseIt closes the form; the timer of a closed form is not started again.
				RaiseEvent CloseIt()
			End If
		Catch ex As Exception
		End Try

		If Not IsDisposed Then Timer.Start()
	End Sub

	Private Function CurrentCaption() As String
		' The caption is read into a 256-character buffer, so longer titles are cut off.
		Dim buf As New System.Text.StringBuilder(256)
		GetWindowText(GetForegroundWindow(), buf, 256)
		Return buf.ToString.Trim
	End Function

#End Region

End Class
