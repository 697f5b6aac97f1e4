Imports System.Globalization
Imports System.Threading

''' <summary>
''' The plug-in as the host loads it: its toolbar buttons, the Word Connect dialog and its checks
''' before a run, and the licence rule.
''' </summary>
Public Class PluginTests

    <Fact>
    Public Sub ButtonsAreAddedOncePerToolbarAndRemovedAtLogoff()
        Using t As New TestHost()
            ' Both views are shown so that each toolbar receives its button before the counts
            ' below.
            t.Host.ShowView(ActHost.HostForm.ListView)
            t.Host.ShowView(ActHost.HostForm.DetailView)

            Assert.Equal(1, t.Host.DetailToolBar.Items.Cast(Of ToolStripItem).Count(Function(i) i.Name = "WordConnect"))
            Assert.Equal(1, t.Host.ListToolBar.Items.Cast(Of ToolStripItem).Count(Function(i) i.Name = "WordConnect_List"))
            Assert.NotNull(t.Host.DetailToolBar.Items("WordConnect").Image)

            ' LogOff removes the button from both toolbars.
            t.Host.LogOff()

            Assert.False(t.Host.DetailToolBar.Items.ContainsKey("WordConnect"))
            Assert.False(t.Host.ListToolBar.Items.ContainsKey("WordConnect_List"))
        End Using
    End Sub

    <Fact>
    Public Sub DialogShowsDemoTemplatesAndTheIniOptions()
        ' OptContacts=2 selects all contacts, and both zero flags clear their boxes, while
        ' chkAttachment is still expected checked though the ini never names it.
        Using t As New TestHost(TestHost.NoPicker & "OptContacts=2" & vbCrLf & "WithHistory=0" & vbCrLf & "WithInquiry=0" & vbCrLf)
            ' A "~$" file and a .txt file are not listed, while the upper-case ".DOTX" is, so the
            ' extension test ignores case.
            File.WriteAllText(Path.Combine(t.Templates, "~$Brief.doc"), "")
            File.WriteAllText(Path.Combine(t.Templates, "Notes.txt"), "")
            File.WriteAllText(Path.Combine(t.Templates, "Angebot.DOTX"), "")
            Dim Names As New List(Of String)
            t.WhenShown(Of WordConnect.formMain)(
                Sub(f)
                    Assert.EndsWith("(DEMO)", f.Text)
                    Assert.Equal("Licensed to: (DEMO)", f.lblLic.Text)
                    Assert.Equal("Start word mail merge", f.cmdStart.Text)
                    Assert.True(f.optAllContacts.Checked)
                    Assert.False(f.chkCreateHistory.Checked)
                    Assert.False(f.chkWithInquiry.Checked)
                    Assert.True(f.chkAttachment.Checked)
                    For i As Integer = 0 To 1
                        f.Grid.Row = i
                        Names.Add(CStr(f.Grid.GetRow().Cells(0).Value))
                    Next
                    f.Grid.Row = 1
                    ' Clicking a row puts that template's full path under Templates into
                    ' txtTemplate.
                    Click(f.Grid)
                    Assert.Equal(Path.Combine(t.Templates, "Brief.adt"), f.txtTemplate.Text)
                    ' Choosing the current-lookup option makes closing save OptContacts=1, in
                    ' place of the 2 that was loaded.
                    f.optCurrentLookUp.Checked = True
                    f.Close()
                End Sub)

            t.ClickWordConnect()

            Assert.Equal({"Angebot.DOTX", "Brief.adt"}, Names)
            ' Closing saved the options for the next opening.
            Dim Ini As String = File.ReadAllText(TestHost.IniFile)
            Assert.Contains("OptContacts=1", Ini)
            Assert.Contains("WithHistory=0", Ini)
        End Using
    End Sub

    <Fact>
    Public Sub DialogIsGermanUnderAGermanCulture()
        Dim Saved As CultureInfo = Thread.CurrentThread.CurrentUICulture
        ' The culture is set before the host opens the dialog, and the Finally restores it so
        ' later tests on this thread see English texts.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
        Try
            Using t As New TestHost()
                Dim Label As String = "", Button As String = ""
                t.WhenShown(Of WordConnect.formMain)(
                    Sub(f)
                        Label = f.lblLic.Text
                        Button = f.cmdStart.Text
                        f.Close()
                    End Sub)

                t.ClickWordConnect()

                Assert.Equal("Lizenziert für: (DEMO)", Label)
                Assert.Equal("Word Erstellung starten", Button)
            End Using
        Finally
            Thread.CurrentThread.CurrentUICulture = Saved
        End Try
    End Sub

    <Fact>
    Public Sub TemplatePickerOpensFirstWhenShowTemplateDialogIsOn()
        ' An empty ini has no ShowTemplateDialog=0, so the file dialog opens before formMain, and
        ' its step is queued first.
        Using t As New TestHost("")
            Dim Template As String = "unset"
            ' Mono's file dialogs are shown in a form of this class; Cancel keeps the template empty.
            t.WhenShown("DialogForm", Sub(f) f.DialogResult = DialogResult.Cancel)
            t.WhenShown(Of WordConnect.formMain)(
                Sub(f)
                    Template = f.txtTemplate.Text
                    f.Close()
                End Sub)

            t.ClickWordConnect()

            Assert.Equal("", Template)
        End Using
    End Sub

    <Fact>
    Public Sub StartWantsAnExistingTemplate()
        Using t As New TestHost()
            t.WhenShown(Of WordConnect.formMain)(
                Sub(f)
                    ' The empty template gives the first message, and the missing file gives the
                    ' second; the two WhenMessage steps answer them in that order.
                    f.cmdStart.PerformClick()
                    f.txtTemplate.Text = Path.Combine(t.Templates, "Gone.adt")
                    f.cmdStart.PerformClick()
                    f.Close()
                End Sub)
            t.WhenMessage(DialogResult.OK)
            t.WhenMessage(DialogResult.OK)

            t.ClickWordConnect()

            Assert.Equal({"Please select a template.", "Template don't exists."}, t.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub MissingOrMalformedKeyLeavesThePluginUnlicensed()
        Dim KeyFile As String = Path.GetTempFileName()
        Try
            ' Each case is tried in turn: no file, text that is not XML, and well-formed XML with
            ' a key; each must leave the plug-in neither licensed nor flagged with an invalid key.
            For Each Content As String In {Nothing, "no xml", "<license><name1>X</name1><name3>Full Demo until : 01.01.2099</name3><regkey>1234-15000001-0014</regkey></license>"}
                If Content Is Nothing Then File.Delete(KeyFile) Else File.WriteAllText(KeyFile, Content)
                Dim L As New WordConnect.Licenser(21, KeyFile)
                Assert.False(L.Licensed)
                Assert.False(L.KeyNotValid)
            Next
        Finally
            ' GetTempFileName created a real file, so the Finally removes it even when an
            ' assertion fails.
            File.Delete(KeyFile)
        End Try
    End Sub

End Class
