Imports System.Reflection
Imports Act.Framework.Histories
Imports WordConnect

''' <summary>
''' The history entries the dialog records after a merge: the question before, one entry per
''' contact with its subject, groups, company and attachment, and the start by Enter.
''' </summary>
Public Class HistoryTests

    ''' <summary>The entries stored since Before was taken, in the order of their contacts.</summary>
    Private Shared Function NewEntries(ByVal t As TestHost, ByVal Before As History()) As History()
        ' Entries that existed before are dropped with Contains, so the result keeps GetHistories'
        ' own order.
        Return t.Host.App.ActFramework.Histories.GetHistories().Where(Function(h) Not Before.Contains(h)).ToArray()
    End Function

    Private Shared Function Brief(ByVal t As TestHost, ByVal Text As String) As String
        ' Every call rewrites Brief.adt, so one test can reuse the name with different text.
        Return Runs.Template(t, "Brief.adt", Text)
    End Function

    <Fact>
    Public Sub InquiryAsksFirstAndNoSkipsTheEntries()
        Using t As New TestHost()
            t.Host.SelectContacts(t.Contact("Doe, Jane"), t.Contact("John Smith"))
            Dim Before As History() = t.Host.App.ActFramework.Histories.GetHistories()
            Dim Tpl As String = Brief(t, "Dear " & Runs.Fld("TBL_CONTACT.LASTNAME"))

            ' Run returns Nothing when the Start click threw nothing. The No answer leaves the
            ' merge done but stores no entries.
            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentLookUp, Nothing, DialogResult.No))
            Assert.Empty(NewEntries(t, Before))

            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentLookUp, Nothing, DialogResult.Yes))
            Assert.Equal({"Doe, Jane", "John Smith"}, NewEntries(t, Before).Select(Function(h) h.Contacts.Single().FullName))
            ' The question is asked once per run, not per contact: two runs with two contacts each
            ' give two messages.
            Assert.Equal({"Create historyentry?", "Create historyentry?"}, t.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutInquiryEveryContactGetsOneEntryAndTheDialogCloses()
        Using t As New TestHost(Runs.Ini("WithInquiry=0"))
            Dim Fw As Act.Framework.ActFramework = t.Host.App.ActFramework
            Dim Before As History() = Fw.Histories.GetHistories()
            ' Every top-level group except "Lieferanten" is set into the dialog's private MG, so
            ' each entry must carry exactly Kunden and Partner.
            Dim Groups As New Act.Framework.Groups.GroupList(Fw.Groups.GetTopLevelGroups(Nothing).Where(Function(g) g.Name <> "Lieferanten").ToList())
            Dim Progress As New List(Of Integer)
            Dim Tpl As String = Brief(t, "Dear " & Runs.Fld("TBL_CONTACT.LASTNAME"))

            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optAllContacts,
                Sub(f)
                    f.txtRegarding.Text = "Angebot"
                    GetType(formMain).GetField("MG", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, Groups)
                    ' Records each change of the bar's value, giving the sequence of distinct
                    ' values the bar passed through.
                    AddHandler f.ProgBar.Invalidated, Sub() If Progress.LastOrDefault() <> f.ProgBar.Value Then Progress.Add(f.ProgBar.Value)
                End Sub))

            Dim Entries As History() = NewEntries(t, Before)
            ' With the all-contacts source, every contact in the database gets one entry, in
            ' GetContacts' order.
            Assert.Equal(Fw.Contacts.GetContacts(Nothing).Select(Function(c) c.FullName), Entries.Select(Function(h) h.Contacts.Single().FullName))
            For Each h As History In Entries
                Assert.Equal(5, h.Type.HistoryTypeId)
                Assert.Equal("Angebot", h.Regarding)
                Assert.Equal({"Kunden", "Partner"}, h.Groups.Select(Function(g) g.Name))
                Assert.Null(h.AttachmentFileName)
                ' Only John Smith's company field is empty: his entry gets his linked company.
                Assert.Equal(If(h.Contacts(0).FullName = "John Smith", {"Acme Ltd"}, {}), h.Companies.Select(Function(c) c.Name))
            Next
            Assert.Empty(t.Messages)
            ' The merge and then the histories each bring the bar to 100; it is reset at the end.
            Assert.Equal({100, 0, 100, 0}, Progress)
            ' The dialog closed itself after the run, and it wrote the chosen source
            ' (OptContacts=2) and the inquiry setting back to the INI.
            Assert.False(Runs.LeftOpen)
            Dim Ini As String = File.ReadAllText(TestHost.IniFile)
            Assert.Contains("OptContacts=2", Ini)
            Assert.Contains("WithInquiry=0", Ini)
        End Using
    End Sub

    <Fact>
    Public Sub SubjectsComeFromRegardingOrBetreffBlocksOfEachLetter()
        Using t As New TestHost(Runs.Ini("WithInquiry=0"))
            t.Host.SelectContacts(t.Contact("Doe, Jane"), t.Contact("Anna Weber"))
            Dim Before As History() = t.Host.App.ActFramework.Histories.GetHistories()
            Dim Typed As Action(Of formMain) = Sub(f) f.txtRegarding.Text = "Typed"
            ' A REGARDING block is cut out of the letter and becomes the subject. A BETREFF
            ' block's markers vanish but its text stays in the letter.
            Dim Tpl As String = Brief(t, "[>REGARDING>]Offer for " & Runs.Fld("TBL_CONTACT.FULLNAME") & "[<REGARDING<]Dear " & Runs.Fld("TBL_CONTACT.LASTNAME") & vbLf & "[>BETREFF>]Our offer[<BETREFF<]")

            ' The typed subject "Typed" is passed, yet a block in the letter wins over it.
            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentLookUp, Typed))

            ' ChrW(12) separates one contact's letter from the next. Field values carry the
            ' unlicensed X, as in "WebeX".
            Assert.Equal({"Dear Doe" & vbLf & "Our offer", "Dear WebeX" & vbLf & "Our offer"}, Runs.ShownLetter().Split(ChrW(12)))
            ' Demo is applied to the whole value: " Jane Doe" becomes " JanX Doe", the fifth
            ' character replaced.
            Assert.Equal({"Offer for " & Runs.Demo(" Jane Doe"), "Offer for " & Runs.Demo("Anna Weber")}, NewEntries(t, Before).Select(Function(h) h.Regarding))

            Before = t.Host.App.ActFramework.Histories.GetHistories()
            ' With only a BETREFF block, its merged text is the subject and also stays in the
            ' letter.
            Tpl = Brief(t, "Dear " & Runs.Fld("TBL_CONTACT.LASTNAME") & vbLf & "[>BETREFF>]About " & Runs.Fld("TBL_CONTACT.BUSINESS_CITY") & "[<BETREFF<]")
            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentLookUp, Typed))

            Assert.Equal({"Dear Doe" & vbLf & "About LondXn", "Dear WebeX" & vbLf & "About Köln"}, Runs.ShownLetter().Split(ChrW(12)))
            Assert.Equal({"About LondXn", "About Köln"}, NewEntries(t, Before).Select(Function(h) h.Regarding))
        End Using
    End Sub

    ''' <summary>Under Mono, CreateHistory's Process.Start of the stored attachment throws "Access
    ''' denied" right after the first entry is stored, out of the Start button's click.</summary>
    <Fact>
    Public Sub SavedLetterIsAttachedForTheCurrentContact()
        Using t As New TestHost(Runs.Ini("WithInquiry=0", "SaveAsDocX=1"))
            t.Host.ShowContact(t.Contact("Doe, Jane"))
            Dim Before As History() = t.Host.App.ActFramework.Histories.GetHistories()
            Dim Tpl As String = Path.Combine(t.Templates, "Brief.adt")

            ' The exception is caught by Run, so the entry stored before it can still be checked.
            Dim Thrown As Exception = Runs.Run(t, Tpl, Function(f) f.optCurrentContact)

            Assert.IsType(Of System.ComponentModel.Win32Exception)(Thrown)
            Assert.Equal("Access denied", Thrown.Message)
            Assert.Contains("formMain.CreateHistory", Thrown.StackTrace)
            Dim Entry As History = NewEntries(t, Before).Single()
            Assert.Equal("Doe, Jane", Entry.Contacts.Single().FullName)
            Assert.Equal("Unser Angebot", Entry.Regarding)
            ' The attachment is a copy in the Attachments folder, named after the template only.
            ' The letter in the temp folder is named after the template, the contact and the
            ' company in brackets.
            Assert.Equal(Path.Combine(t.Folder, "Attachments", "Brief.docx"), Entry.AttachmentFileName)
            Dim Saved As String = File.ReadAllText(Path.Combine(Runs.TempFolder(t), "Brief-Doe, Jane[Acme Ltd].docx"))
            Assert.Contains(vbLf & "Ms Doe," & vbLf, Saved)
            Assert.Equal(Saved, File.ReadAllText(Entry.AttachmentFileName))
        End Using
    End Sub

    <Fact>
    Public Sub EnterInTheSubjectStartsTheRunOnlyWithKeyStart()
        For Each KeyStart As String In {"0", "1"}
            ' Each value gets a fresh host and INI, so the two runs share no entries.
            Using t As New TestHost(Runs.Ini("WithInquiry=0", "Attached=0", "KeyStart=" & KeyStart))
                t.Host.ShowContact(t.Contact("John Smith"))
                Dim Before As History() = t.Host.App.ActFramework.Histories.GetHistories()

                Assert.Null(Runs.Run(t, Brief(t, "Hello"), Function(f) f.optCurrentContact,
                    Sub(f)
                        f.txtRegarding.Text = "Per Enter"
                        PressEnter(f.txtRegarding)
                        ' With KeyStart=0, Enter starts nothing and the dialog stays open, so it
                        ' is closed here. With KeyStart=1 the run has already closed it.
                        If f.Visible Then f.Close()
                    End Sub))

                ' Only KeyStart=1 stores the subject typed before Enter.
                Assert.Equal(If(KeyStart = "1", {"Per Enter"}, {}), NewEntries(t, Before).Select(Function(h) h.Regarding))
            End Using
        Next
    End Sub

End Class
