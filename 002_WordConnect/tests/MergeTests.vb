Imports System.Reflection
Imports System.Text
Imports WordConnect

''' <summary>
''' The mail merge as the dialog starts it: the template copy and data file, the letter Word shows
''' or saves for each source, and the field values.
''' </summary>
Public Class MergeTests

    Private Shared Function Letter(ByVal t As TestHost, ByVal Source As Func(Of formMain, RadioButton)) As String()
        Dim Tpl As String = Runs.Template(t, "Ort.adt", Runs.Fld("TBL_CONTACT.LASTNAME") & ", " & Runs.Fld("TBL_CONTACT.BUSINESS_CITY"))
        Assert.Null(Runs.Run(t, Tpl, Source))
        Return Runs.ShownLetter().Split(ChrW(12))
    End Function

    Private Shared Function Expected(ByVal ParamArray Contacts() As Act.Framework.Contacts.Contact) As String()
        Return Contacts.Select(Function(c) Runs.Demo(CStr(c("TBL_CONTACT.LASTNAME"))) & ", " & Runs.Demo(CStr(c("TBL_CONTACT.BUSINESS_CITY")))).ToArray()
    End Function

    <Fact>
    Public Sub CurrentContactGetsOneLetterShownInWordAndLogged()
        Dim LogFile As String = Path.Combine(TestHost.PlugIns, "WordConnect.log")
        File.Delete(LogFile)
        Using t As New TestHost(Runs.Ini("WithHistory=0", "Log=1"))
            t.Host.ShowContact(t.Contact("Doe, Jane"))
            Assert.Equal({"Doe, LondXn"}, Letter(t, Function(f) f.optCurrentContact))
            ' With Log=1 the run is logged beside the INI, a timestamp before each line.
            Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d Start : .*Ort\.adt\r?$", File.ReadAllLines(LogFile)(0))
        End Using
        File.Delete(LogFile)
    End Sub

    <Fact>
    Public Sub CurrentLookupGetsOneSectionPerSelectedContact()
        Using t As New TestHost(Runs.Ini("WithHistory=0"))
            t.Host.ShowView(ActHost.HostForm.ListView)
            t.Host.SelectContacts(t.Contact("John Smith"), t.Contact("Anna Weber"))
            Assert.Equal(Expected(t.Contact("Anna Weber"), t.Contact("John Smith")), Letter(t, Function(f) f.optCurrentLookUp))
        End Using
    End Sub

    <Fact>
    Public Sub AllContactsGetOneSectionEach()
        Using t As New TestHost(Runs.Ini("WithHistory=0"))
            t.Host.ShowView(ActHost.HostForm.ListView)
            ' A lookup of one, so that all contacts differ from it.
            t.Host.SelectContacts(t.Contact("John Smith"))
            Assert.Equal(Expected(t.Host.App.ActFramework.Contacts.GetContacts(Nothing).ToArray()), Letter(t, Function(f) f.optAllContacts))
        End Using
    End Sub

    <Fact>
    Public Sub GetActFieldTurnsTheFieldCodeIntoAMergeFieldName()
        Using t As New TestHost()
            Dim WM As New WordConnectManager(New ActManager(t.Host.App))
            Assert.Equal("TBL_CONTACT___FULLNAME", WM.GetActField(" DOCVARIABLE [ACTFIELD]TBL_CONTACT.FULLNAME \* MERGEFORMAT "))
            Assert.Equal("MY_TBL_CONTACT___BUSINESS_PHONE", WM.GetActField("DOCVARIABLE [ACTFIELD]MY:TBL_CONTACT.BUSINESS_PHONE"))
            Assert.Equal("L_TBL_CONTACT___BUSINESS_CITY", WM.GetActField(" DOCVARIABLE  L:TBL_CONTACT.BUSINESS_CITY \* Upper \* MERGEFORMAT"))
        End Using
    End Sub

    ''' <summary>Reads the copy, the data file and the rewritten field codes while the merge runs,
    ''' when the manager reports that the data file is written.</summary>
    <Fact>
    Public Sub CopyAndDataFileLieInTheUsersTempFolderUntilTheMergeEnds()
        Using t As New TestHost(Runs.Ini("WithHistory=0", "SaveAsDocX=1", "TXTMode=2"))
            Dim Folder As String = Runs.TempFolder(t)
            Dim Files As String() = Nothing, Data As Byte() = Nothing, Codes As New List(Of String)
            Dim Capture As Action(Of formMain) =
                Sub(f)
                    Dim WM As WordConnectManager = GetType(formMain).GetProperty("WM", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                    AddHandler WM.ProgressBar,
                        Sub(Percent)
                            If Percent < 100 Then Return
                            Files = Directory.GetFiles(Folder).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n.EndsWith(".csv")).ToArray()
                            Data = File.ReadAllBytes(Directory.GetFiles(Folder, "*.csv").Single())
                            Codes.Clear()
                            For Each fd In PrivateField(WM, "Word").Documents(1).Fields
                                Codes.Add(fd.Code.Text)
                            Next
                        End Sub
                End Sub
            Dim Name As String = Runs.Fld("TBL_CONTACT.FULLNAME")
            Dim Tpl As String = Runs.Template(t, "Fn.adt", Name & " in " & Runs.Fld("TBL_CONTACT.BUSINESS_CITY") & ", again " & Name)

            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentContact, Capture))

            Assert.Matches("^[0-9a-f-]{36}\.docx$", Files(0))
            ' The data file's name cuts four characters off the copy's, so ".docx" leaves a dot.
            Assert.Equal(Path.GetFileNameWithoutExtension(Files(0)) & "..csv", Files(1))
            Assert.Equal({"MERGEFIELD F0 \* MERGEFORMAT", "MERGEFIELD F1 \* MERGEFORMAT", "MERGEFIELD F0 \* MERGEFORMAT"}, Codes)
            Assert.Equal({&HFF, &HFE}, Data.Take(2).Select(Function(b) CInt(b)))
            Assert.Equal("""F""0;""F""1" & Environment.NewLine & """HansXMüllXr"";""MüncXen""" & Environment.NewLine, Encoding.Unicode.GetString(Data, 2, Data.Length - 2))
            Assert.Equal("HansXMüllXr in MüncXen, again HansXMüllXr", Runs.ShownLetter())
            Assert.Empty(Directory.GetFiles(Folder))

            ' Without fields the data file still gets two columns.
            Tpl = Runs.Template(t, "Plain.adt", "No fields here.")
            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentContact, Capture))

            Assert.Equal("""F""0;""F""1" & Environment.NewLine & """EX"";""EX""" & Environment.NewLine, Encoding.Unicode.GetString(Data, 2, Data.Length - 2))
            Assert.Equal("No fields here.", Runs.ShownLetter())
            Assert.Empty(Directory.GetFiles(Folder))
        End Using
    End Sub

    <Fact>
    Public Sub FieldValuesFollowTheirTypeAndTheDemoRule()
        For Each WithoutCode As Boolean In {False, True}
            Using t As New TestHost(Runs.Ini("WithHistory=0", "WithoutCountryCode=" & If(WithoutCode, "1", "0")))
                Dim Jane = t.Contact("Doe, Jane"), Anna = t.Contact("Anna Weber")
                Jane("TBL_CONTACT.NOTES") = "Say ""hi""" & vbCrLf & "now"
                Jane("TBL_CONTACT.BIRTHDAY") = New Date(1985, 11, 3, 14, 35, 0)
                Anna("TBL_CONTACT.BIRTHDAY") = New Date(1990, 6, 1, 8, 5, 0)
                Anna("TBL_CONTACT.IS_CUSTOMER") = False
                t.Host.SelectContacts(Jane, Anna)
                Dim Lines As String() = {"N=TBL_CONTACT.FULLNAME", "C=TBL_CONTACT.COMPANYNAME", "P=TBL_CONTACT.BUSINESS_PHONE",
                    "K=TBL_CONTACT.IS_CUSTOMER", "B=TBL_CONTACT.BIRTHDAY", "I=TBL_CONTACT.NOTES", "U=TBL_CONTACT.NOPE",
                    "L=L:TBL_CONTACT.BUSINESS_CITY", "M=MY:TBL_CONTACT.FULLNAME", "Q=MY:TBL_CONTACT.BUSINESS_PHONE"}
                Dim Tpl As String = Runs.Template(t, "Werte.adt", String.Join(vbLf, Lines.Select(Function(l) l.Substring(0, 2) & Runs.Fld(l.Substring(2)))))

                Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentLookUp))

                ' "Doe, Jane" turns into " Jane Doe" and the company "Weber;Anna" into "Anna Weber";
                ' the user's own record is Hans Müller's.
                Dim ShortDate As Func(Of Object, String) = Function(d) Runs.Demo(FormatDateTime(d, DateFormat.ShortDate))
                Dim Common As String = vbLf & "U=" & vbLf & "L=Ort" & vbLf & "M=" & Runs.Demo("Hans Müller") & vbLf & "Q=" & Runs.Demo(If(WithoutCode, "89 1234567", "+49 89 1234567"))
                Assert.Equal({
                    "N=" & Runs.Demo(" Jane Doe") & vbLf & "C=" & Runs.Demo("Acme Ltd") & vbLf & "P=" & Runs.Demo(If(WithoutCode, "20 7946 0000", "+44 20 7946 0000")) & vbLf &
                    "K=Yes" & vbLf & "B=" & ShortDate(Jane("TBL_CONTACT.BIRTHDAY")) & vbLf & "I=" & Runs.Demo("Say hi  now") & Common,
                    "N=" & Runs.Demo("Anna Weber") & vbLf & "C=" & Runs.Demo("Anna Weber") & vbLf & "P=" & Runs.Demo("0221 987654") & vbLf &
                    "K=No" & vbLf & "B=" & ShortDate(Anna("TBL_CONTACT.BIRTHDAY")) & vbLf & "I=" & Common}, Runs.ShownLetter().Split(ChrW(12)))
            End Using
        Next
    End Sub

    ''' <summary>History, attachment and current contact chosen: the letter is saved, not shown
    ''' (unless AlwaysVisible). Answering No to the history question keeps the run free of the
    ''' Process.Start that fails under Mono (formMain.Start swallows it there).</summary>
    <Fact>
    Public Sub LetterIsSavedUnderTheTemplateAndContactName()
        Using t As New TestHost(Runs.Ini("SaveAsDocX=1"))
            t.Host.ShowContact(t.Contact("Doe, Jane"))
            Dim Folder As String = Runs.TempFolder(t)
            Dim Tpl As String = Runs.Template(t, "Brief.adt", "Dear " & Runs.Fld("TBL_CONTACT.LASTNAME"))
            Dim Histories As Integer = t.Host.App.ActFramework.Histories.GetHistories().Length

            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentContact, Sub(f) File.WriteAllText(Path.Combine(Folder, "Brief-Doe, Jane[Acme Ltd].docx"), "taken"), DialogResult.No))

            Assert.Equal("Dear Doe", File.ReadAllText(Path.Combine(Folder, "Brief-Doe, Jane[Acme Ltd]-2.docx")))
            Assert.Null(Runs.ShownLetter())
            Assert.Equal({"Create historyentry?"}, t.Messages)
            Assert.Equal(Histories, t.Host.App.ActFramework.Histories.GetHistories().Length)

            File.WriteAllText(TestHost.IniFile, Runs.Ini("SaveAsDocX=1", "AlwaysVisible=1"))
            Assert.Null(Runs.Run(t, Tpl, Function(f) f.optCurrentContact, Nothing, DialogResult.No))

            Assert.Equal("Dear Doe", File.ReadAllText(Path.Combine(Folder, "Brief-Doe, Jane[Acme Ltd].docx")))
            ' Word is shown; the saved letter itself was closed in it after SaveAs.
            Assert.Equal("", Runs.ShownLetter())
        End Using
    End Sub

End Class

''' <summary>Runs of the dialog and what a test reads of them.</summary>
Friend Module Runs

    Public Function Ini(ByVal ParamArray Lines() As String) As String
        Return TestHost.NoPicker & String.Join(vbCrLf, Lines) & vbCrLf
    End Function

    ''' <summary>The folder of the user's template copies, data files and saved letters.</summary>
    Public Function TempFolder(ByVal t As TestHost) As String
        Return Path.Combine(Environment.GetEnvironmentVariable("TEMP"), "_WordConnect", t.Host.App.ActFramework.CurrentUser.ID.ToString())
    End Function

    ''' <summary>A field as the template editor writes it into a template.</summary>
    Public Function Fld(ByVal Name As String) As String
        Return "{ DOCVARIABLE [ACTFIELD]" & Name & " \* MERGEFORMAT |<" & Name & ">}"
    End Function

    Public Function Template(ByVal t As TestHost, ByVal Name As String, ByVal Text As String) As String
        Dim P As String = Path.Combine(t.Templates, Name)
        File.WriteAllText(P, Text)
        Return P
    End Function

    ''' <summary>Unlicensed, every fifth character of a value is X.</summary>
    Public Function Demo(ByVal Value As String) As String
        Return New String(Value.Select(Function(c, i) If((i + 1) Mod 5 = 0, "X"c, c)).ToArray())
    End Function

    ''' <summary>The text of the Word stand-in's window, Nothing when Word is not shown.</summary>
    Public Function ShownLetter() As String
        Dim W As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "Editor")
        Return If(W Is Nothing, Nothing, W.Controls.OfType(Of RichTextBox).Single().Text)
    End Function

    ''' <summary>Whether the last Run's dialog was still open after the click.</summary>
    Public LeftOpen As Boolean

    ''' <summary>Opens the dialog from the toolbar, chooses the template and the source, runs Setup,
    ''' clicks Start unless Setup closed the dialog, gives the Answer to the question; returns what
    ''' the click threw. A dialog still open afterwards is closed (LeftOpen).</summary>
    Public Function Run(ByVal t As TestHost, ByVal TemplatePath As String, ByVal Source As Func(Of formMain, RadioButton), Optional ByVal Setup As Action(Of formMain) = Nothing, Optional ByVal Answer As DialogResult = DialogResult.None) As Exception
        Dim Thrown As Exception = Nothing
        t.WhenShown(Of formMain)(
            Sub(f)
                f.txtTemplate.Text = TemplatePath
                Source(f).Checked = True
                If Setup IsNot Nothing Then Setup(f)
                Try
                    If f.Visible Then f.cmdStart.PerformClick()
                Catch ex As Exception
                    Thrown = ex
                End Try
                LeftOpen = f.Visible
                If f.Visible Then f.Close()
            End Sub)
        If Answer <> DialogResult.None Then t.WhenMessage(Answer)
        t.ClickWordConnect()
        Return Thrown
    End Function

End Module
