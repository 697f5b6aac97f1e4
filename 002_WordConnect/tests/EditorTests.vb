Imports System.Globalization
Imports System.Threading
Imports WordConnect

''' <summary>
''' The Word field editor behind the dialog's "Word Editor" button: Word with the template or a new
''' document, the field list, the fields a double-click inserts, and its end with Word.
''' </summary>
Public Class EditorTests

    ''' <summary>The Word stand-in's windows (a Form of the class Editor each).</summary>
    Private Shared Function WordWindows() As List(Of Form)
        ' Matched by type name, so any open form class named Editor counts as a Word window.
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "Editor").ToList()
    End Function

    Private Shared Sub Insert(ByVal e As formEditor, ByVal DisplayName As String)
        ' Selects the row whose first column shows DisplayName, then double-clicks it. A name not
        ' in the list gives IndexOf -1.
        e.Grid.Row = Column(e.Grid, 0).IndexOf(DisplayName)
        DoubleClick(e.Grid)
    End Sub

    <Fact>
    Public Sub EditorPutsAFieldIntoTheTemplateWhichMergesOnceSavedFromWord()
        Using t As New TestHost(TestHost.NoPicker & "WithHistory=0" & vbCrLf)
            ' The template is written straight into the host's templates folder so the dialog can
            ' open it by path.
            Dim Template As String = Path.Combine(t.Templates, "Neu.adt")
            File.WriteAllText(Template, "Hallo ")
            Dim Saved As String = ""
            t.WhenShown(Of formMain)(
                Sub(f)
                    f.txtTemplate.Text = Template
                    f.UiButton1.PerformClick()
                    Dim Editor As formEditor = Application.OpenForms.OfType(Of formEditor).Single()
                    Dim Word As Form = WordWindows().Single()
                    Assert.Equal("Neu.adt - Word", Word.Text)
                    ' The caret goes after "Hallo " (six characters), where the double-click
                    ' inserts the field.
                    Word.Controls.OfType(Of RichTextBox).Single().Select(6, 0)
                    Insert(Editor, "Kontakt")
                    ' File > Save in Word's window.
                    CType(Word.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(0).PerformClick()
                    Saved = File.ReadAllText(Template)
                    Word.Close()
                    ' Closing Word must dispose the editor before Start is clicked. Otherwise the
                    ' merge would run while the template is still open in the editor.
                    WaitUntil(Function() Editor.IsDisposed)
                    f.cmdStart.PerformClick()
                End Sub)

            t.ClickWordConnect()

            ' The saved field keeps both the DOCVARIABLE code with the real name and the shown
            ' text "<Kontakt>" after the bar.
            Assert.Equal("Hallo { DOCVARIABLE [ACTFIELD]TBL_CONTACT.FULLNAME \* MERGEFORMAT|<Kontakt>}", Saved)
            ' The merge of the current contact, "Hans Müller" with every fifth character an X as
            ' without a licence.
            Assert.Equal("Hallo HansXMüllXr", WordWindows().Single().Controls.OfType(Of RichTextBox).Single().Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWordClosesTheEditorAndTheNextClickOpensANewOne()
        Using t As New TestHost()
            Dim Titles As New List(Of String)
            t.WhenShown(Of formMain)(
                Sub(f)
                    f.UiButton1.PerformClick()
                    Dim First As formEditor = Application.OpenForms.OfType(Of formEditor).Single()
                    Dim Raised As Integer = 0
                    ' Counts each CloseIt event, so a second report of Word's end would show up as
                    ' 2.
                    AddHandler First.CloseIt, Sub() Raised += 1
                    Titles.Add(WordWindows().Single().Text)
                    ' A second click while it is open only shows it again.
                    f.UiButton1.PerformClick()
                    Assert.Same(First, Application.OpenForms.OfType(Of formEditor).Single())
                    WordWindows().Single().Close()
                    WaitUntil(Function() First.IsDisposed)
                    ' The closed editor's timer stops, so Word's end is reported once.
                    Dim Later As Date = Now.AddSeconds(1.5)
                    ' The 1.5-second wait gives a timer that still ran time to raise CloseIt
                    ' again.
                    WaitUntil(Function() Now > Later)
                    Assert.Equal(1, Raised)
                    Assert.Empty(Application.OpenForms.OfType(Of formEditor))
                    f.UiButton1.PerformClick()
                    ' After the old editor is disposed, the next click builds a new instance
                    ' instead of reusing it.
                    Assert.NotSame(First, Application.OpenForms.OfType(Of formEditor).Single())
                    Titles.Add(WordWindows().Single().Text)
                    f.Close()
                End Sub)

            t.ClickWordConnect()

            ' Without a template Word gets a new document.
            Assert.Equal({"Dokument1 - Word", "Dokument1 - Word"}, Titles)
        End Using
    End Sub

    <Fact>
    Public Sub FieldCodesFollowTheOptionAndTheUnlicensedListKeepsVowelsAndK()
        Using t As New TestHost()
            ' Built directly with an empty template path, so Word opens a new document; no dialog
            ' is needed.
            Dim e As New formEditor(New ActManager(t.Host.App), "")
            e.Show()
            ' The unlicensed field list shows seven display names in alphabetical order.
            Assert.Equal({"Adresse 1", "Anrede", "E-Mail", "Info", "Kontakt", "Kunde", "Ort"}, Column(e.Grid, 0))
            Assert.Equal("Fieldname", e.Grid.RootTable.Columns("DisplayName").Caption)
            Insert(e, "Kontakt")
            ' Each option prefixes both the code and the shown text: none by default, L: for
            ' optLabel and MY: for optMyRecord.
            e.optLabel.Checked = True
            Insert(e, "Ort")
            e.optMyRecord.Checked = True
            Insert(e, "Anrede")

            ' WM is private, so reflection reaches it. Its Word document's Fields are read
            ' late-bound, one Result and Code per field.
            Dim Fields As Object = PrivateField(e, "WM").WDoc.Fields
            Dim Found As New List(Of String)
            For Each F As Object In Fields
                Found.Add(F.Result.Text & "=" & F.Code.Text)
            Next
            Assert.Equal({"<Kontakt>= DOCVARIABLE [ACTFIELD]TBL_CONTACT.FULLNAME \* MERGEFORMAT",
                          "<L:Ort>= DOCVARIABLE [ACTFIELD]L:TBL_CONTACT.BUSINESS_CITY \* MERGEFORMAT",
                          "<MY:Anrede>= DOCVARIABLE [ACTFIELD]MY:TBL_CONTACT.SALUTATION \* MERGEFORMAT"}, Found)
        End Using
    End Sub

    <Fact>
    Public Sub FieldListHeaderIsGermanUnderAGermanCulture()
        Dim Saved As CultureInfo = Thread.CurrentThread.CurrentUICulture
        ' Only the UI culture decides the captions; the earlier culture is restored in Finally so
        ' that later tests sharing this thread are unaffected.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
        Try
            Using t As New TestHost()
                Dim e As New formEditor(New ActManager(t.Host.App), "")
                e.Show()
                Assert.Equal("Feldname", e.Grid.RootTable.Columns("DisplayName").Caption)
                Assert.Equal("Beschriftung", e.optLabel.Text)
            End Using
        Finally
            Thread.CurrentThread.CurrentUICulture = Saved
        End Try
    End Sub

End Class
