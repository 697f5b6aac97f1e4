Imports system.runtime.interopservices
Imports system.io
Imports Act.Framework
Imports Act.Framework.Phones
Imports System.Text
Imports Act.Framework.Contacts
Imports Act.Shared.Collections
Imports System.Timers

''' <summary>
''' Builds a merge letter from a copy of a template. Fields maps each placeholder index Fn to an
''' ACT! field name and fixes the column order of the data file.
''' </summary>
Public Class WordConnectManager

    Dim AM As ActManager
    Dim Word
    Dim Fields As Specialized.StringCollection

    Public Event ProgressBar(ByVal Percent As Integer)
    Public WDocSaveName As String
    Public Contacts As Act.Framework.Contacts.ContactList
    Public WithEvents ShowTimer As New Timers.Timer

    Public Sub New(ByVal ActManager As ActManager)
        AM = ActManager

        ' Timer für das Word Sichtbar setzen
        ' wird in UserInterface.vb behandelt
        ' aber erst hier initialisiert, damit
        ' die UI Konsistent bleibt
        Me.ShowTimer.Interval = 250
        Me.ShowTimer.Stop()

        ' Datenbank-Datenorden löschen, denn
        ' XP vergisst das sonst nicht
        ClearTemplateFolder()

    End Sub

    ''' <summary>
    ''' Uses the same Word field as Start and sets it to Nothing at the end. If no Word is running,
    ''' nothing happens.
    ''' </summary>
    Public Sub ShowWord()
        ' Kann kommen, das das
        ' Word hinter dem ACT!
        ' ist, WordConnect hat es für
        ' uns aber brav auf sichtbar gesetzt,
        ' also muss es hoch. Und schön
        ' zwischen die Applikationen, dass
        ' man auch sieht, wo es ist.
        Try
            Word = GetObject(, "WORD.APPLICATION")
            With Word
                .Visible = True
                .Activate()
            End With
            Word = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fields must already be created, which Start does just before the first call. Only fields of
    ''' type 64 are rewritten; every other field keeps its code.
    ''' </summary>
    Public Sub ReplaceFields(ByVal WordFields)
        ' Diese Sub geht alle Fields im
        ' Bereich "durch", entfernt enthaltene
        ' Leerzeichen und ersetzt den Inhalt
        ' durch einen Merge - Block ohne das MERGEFORMAT

        Dim oDocVar
        Dim ActField As String
        Dim i As Integer

        ' Alle Felder durchgehen und prüfen, ob es sich um
        ' einen Act!-Field handelt (Docvariable)
        For Each oDocVar In WordFields
            If oDocVar.Type = 64 Then
                ' Wortfelder des Texttyps werden laut
                ' GetActField aufbereitet
                ActField = Me.GetActField(oDocVar.Code.Text)

                ' Wenn in der Feldliste nicht enthalten,
                ' dann eintragen
                If Not Fields.Contains(ActField) Then Fields.Add(ActField)

                ' Nun ist er sicher in der Feldliste.
                ' Die Feldnummer ermitteln (0-basierend)
                For i = 0 To Fields.Count - 1
                    ' Wenn die Feldliste den aktuellen
                    ' Feldnamen enthält, dieses Feld
                    ' durch einen Act!-Placeholder ersetzen
                    If Fields(i) = ActField Then
                        ' The number after F is this field's column index in the data file, so
                        ' Fields must keep its order until CreateDataFile has written every line;
                        ' a name used twice gets the same Fn both times.
                        oDocVar.Code.Text = "MERGEFIELD F" & i.ToString() & " \* MERGEFORMAT"
                        Exit For
                    End If
                Next

                ' abschliessend das Feld aktualisieren.
                oDocVar.Update()
                oDocVar.UpdateSource()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The order matters: placeholders are rewritten before the data file is written, and the
    ''' macros are captured before the template copy is closed. Only the copy is opened, so the
    ''' template file itself is never changed.
    ''' </summary>
    Public Sub Start(ByVal TemplatePath As String, ByVal Source As enumSource, ByVal TemplateName As String, ByVal SaveIt As Boolean)
        ' Das ist nun die Hauptroutine, die
        ' Aufbau und Verteilung des Serien-
        ' Briefes übernimmt.

        ' String für unseren Datenpfad
        Dim DataFile As String


        '#######################################################################################
        '# Start
        Dim StartTime As DateTime = Now
        AM.Log("Start : " & TemplatePath)

        ' Das Template kopieren
        Dim TemplateCopy As String = GetTemplateCopy(TemplatePath)

        Word = Nothing

        ' Mit Word den Serienbrief aufbauen
        ' zuerst eine Anwendungsinstanz anfordern
        Try
            AM.Log("GetObject 1")
            ' The lookup order is: a running Word, then an optional hidden pre-start, then a new
            ' instance, then a running one again. Every failure is swallowed, so Word can still be
            ' Nothing afterwards.
            Word = GetObject(, "WORD.APPLICATION")
        Catch ex As Exception

            ' Alles klar :) Keine Instanz läuft
            ' Jetzt muss er es nach Einstellungen machen

            Try
                If AM.Config.PreStartWord Then
                    AM.Log("PreStartWord")
                    Dim wPath As String = AM.GetWinWordPath()
                    AM.Log("Path -> " & wPath)
                    ' Shell returns when the program ends or the timeout runs out, so a Word that
                    ' keeps running blocks for the full wait, e.g. PreStartWordWait 5 gives 5000
                    ' ms.
                    Shell(wPath, AppWinStyle.Hide, True, AM.Config.PreStartWordWait * 1000)
                    AM.Log("Started Go On")
                    Try
                        AM.Log("GetObject 2")
                        Word = GetObject(, "WORD.APPLICATION")
                    Catch ex9 As Exception

                    End Try
                End If
            Catch ex3 As Exception

            End Try

            Try
                If Word Is Nothing Then
                    AM.Log("CreateObject 1")
                    Word = CreateObject("Word.Application", "")
                End If
            Catch
                Try
                    If Word Is Nothing Then
                        ' Wenn kein Objekt möglich ist
                        ' evtl. ein Objekt anfordern, dass es schon gibt
                        AM.Log("GetObject 3")
                        Word = GetObject(, "WORD.APPLICATION")
                    End If
                Catch ex8 As Exception

                End Try
            End Try
        End Try

        AM.Log("Laden : " & TemplateCopy)
        ' Die kopierte Datei aufmachen
        Dim Doc = Word.Documents.Open(TemplateCopy)

        ' Wir wollen den richtigen View haben 
        Try
            Doc.ActiveWindow.ActivePane.View.Type = 1
        Catch ex7 As Exception
            ' Mist geht
        End Try


        ' Unsere Feldliste initialisieren
        Fields = New Specialized.StringCollection

        '#######################################################################################
        '# Orte ersetzen

        ' Hier die Docvariable suchen und replacen

        ' Zuerst die Fliessfelder im Haupttext
        ' durchgehen.
        Me.ReplaceFields(Doc.Content.Fields)

        ' Alle Objekte durchcountern (Unterobjekte auch) und die fields-collection nehmen
        ' vorsichtshalber als try, das classengut verursachte ansonsten immer off by one errors.
        Dim ShapesCount As Integer = Doc.Shapes.count
        ' The shape collections start at 1. Canvas items and the text frame each get their own
        ' Try, so a shape without one is still searched for the other.
        Dim sc As Integer = 1
        Do While sc <= ShapesCount
            Try
                Dim SubShapesCount As Integer = Doc.Shapes(sc).CanvasItems.Count
                Dim ssc As Integer = 1
                Do While ssc <= SubShapesCount
                    Me.ReplaceFields(Doc.Shapes(sc).CanvasItems(ssc).TextFrame.TextRange.Fields)
                    ssc += 1
                Loop
            Catch ex5 As Exception
            End Try

            Try
                Me.ReplaceFields(Doc.Shapes(sc).TextFrame.ContainingRange.Fields)
            Catch ex6 As Exception
            End Try

            sc += 1
        Loop


        ' Jetzt alle Felder und Shapes in allen Kopf- und Fußzeilen.
        If AM.Config.RenderHeaderAndFooter Then
            Dim oHfSec
            Dim oHeader
            Dim oFooter
            ' Each header has its own Try, so one failing header does not stop the others.
            For Each oHfSec In Doc.Sections
                Try
                    For Each oHeader In oHfSec.Headers
                        Try
                            Me.ReplaceFields(oHeader.Range.Fields)
                        Catch ex11 As Exception

                        End Try
                    Next
                Catch ex10 As Exception

                End Try
            Next

            For Each oHfSec In Doc.Sections
                Try
                    For Each oFooter In oHfSec.Footers
                        Try
                            Me.ReplaceFields(oFooter.Range.Fields)
                        Catch ex13 As Exception

                        End Try
                    Next
                Catch ex12 As Exception

                End Try
            Next
        End If

        ' hier 2 Felder hineinwerfen, wenn keine
        ' Für Activ Card.
        If Fields.Count = 0 Then Fields.Add("EMPTY1")
        If Fields.Count = 1 Then Fields.Add("EMPTY2")

        ' Strings für Datafile erstellen
        DataFile = TemplateCopy.Substring(0, TemplateCopy.Length - 4) & ".csv"
        AM.Log("DataFile : " & TemplateCopy)

        ' Die Datendatei erzeugen
        Me.CreateDataFile(DataFile, Source)

        ' Jetzt kommt Windows-Programmier-Stil
        ' des Fragment Programming auf. es wird
        ' eine rießen codestück erzeugt und gigantische
        ' code konstrukte verwendet.
        ' Das File gehört zu WordConnect, kann also nachgelernt
        ' werden.
        Dim ReImpTemps As New ArrayList
        Dim ReImpCode As String = ""
        Dim MyReferences As New Collections.ArrayList
        ' The macros have to be captured before the merge. The document module's code is kept as
        ' text, every other component is exported to a .vba file in the temp folder, and reference
        ' paths are collected. This only covers projects whose FileName matches the open template
        ' copy.
        If AM.Config.ReImportVBA Then
            Dim VBI As Integer
            Dim ReImpComp As Integer
            For VBI = 1 To Doc.VBProject.Collection.Count
                For ReImpComp = 1 To Doc.VBProject.Collection(VBI).VBComponents.Count
                    Try
                        If Doc.FullName = Doc.VBProject.Collection(VBI).FileName Then
                            If Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).type = 100 Then
                                ' Code des Dokumentmoduls merken
                                ReImpCode = Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).CodeModule.Lines(1, Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).CodeModule.CountOfLines)
                            Else
                                'Export
                                Dim ReImpTemp As String = System.Environment.GetEnvironmentVariable("TEMP") & "\_WordConnect\" & AM.AppFramework.CurrentUser.ID.ToString & "\" & CStr(VBI) & "_" & Guid.NewGuid.ToString & ".vba"
                                ReImpTemps.Add(ReImpTemp)
                                Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).Export(ReImpTemp)
                            End If
                        End If
                    Catch

                    End Try
                Next

                If Doc.FullName = Doc.VBProject.Collection(VBI).FileName Then
                    Dim i As Integer
                    Dim k As Integer = Doc.VBProject.Collection(VBI).References.Count
                    For i = 1 To k
                        MyReferences.Add(Doc.VBProject.Collection(VBI).References(i).FullPath)
                    Next
                End If
            Next
        End If

        ' Jetzt das Word köpfen
        If Not SaveIt Or AM.Config.AlwaysVisible Then
            Word.Visible = True
            Word.Activate()
        End If

        ' Den Serienbrief erstellen...
        AM.Log("Serienbríef")
        Doc.MailMerge.OpenDataSource(DataFile, System.Reflection.Missing.Value, False, False, True, False, "", "", False, "", "", "", "", "")
        Doc.MailMerge.Destination = 0
        Doc.MailMerge.SuppressBlankLines = True
        Doc.MailMerge.DataSource.FirstRecord = 1
        Doc.MailMerge.DataSource.LastRecord = -16
        Doc.MailMerge.Execute()

        ' Das Template schliessen
        AM.Log("Schliessen")
        ' The copy is closed without saving so that only the merge result stays open, which the
        ' Documents.Count check below relies on.
        Doc.Close(False)

        ' Den letzten Mergevorgang finden
        AM.Log("Doc holen")
        ' When only one document is open it has to be the merge result; otherwise the search falls
        ' back to creation date only and then to the active document.
        If Word.Documents.Count = 1 Then
            AM.Log("Active")
            Doc = Word.ActiveDocument
        Else
            Dim CorrectDoc As Boolean = False
            Try
                Doc = Nothing

                AM.Log("Name and Time")
                Dim j As Integer
                Dim DocCount As Integer = Word.Documents.Count
                For j = 1 To DocCount
                    Try
                        AM.Log(CStr(j) & " -> " & Word.Documents(j).Name)
                        Dim EarliestCreation As DateTime = StartTime.AddSeconds(-(StartTime.Second + 1))
                        If EarliestCreation <= CDate(Word.Documents(j).BuiltInDocumentProperties("Creation date").Value) _
                            And (CStr(Word.Documents(j).Name).StartsWith("Serienbrief") _
                            Or CStr(Word.Documents(j).Name).StartsWith("Mailmerge")) Then
                            AM.Log("Set " & CStr(j) & " -> " & Word.Documents(j).Name)
                            Doc = Word.Documents(j)
                            Exit For
                        End If
                    Catch ex As Exception
                        AM.Log("#" & CStr(j) & " -> " & ex.Message)
                    End Try
                Next

                If Doc Is Nothing Then
                    AM.Log("Only Time")
                    DocCount = Word.Documents.Count
                    For j = 1 To DocCount
                        Try
                            AM.Log(CStr(j) & " -> " & Word.Documents(j).Name)
                            Dim EarliestCreation As DateTime = StartTime.AddSeconds(-(StartTime.Second + 1))
                            If EarliestCreation <= CDate(Word.Documents(j).BuiltInDocumentProperties("Creation date").Value) Then
                                AM.Log("Set " & CStr(j) & " -> " & Word.Documents(j).Name)
                                Doc = Word.Documents(j)
                                Exit For
                            End If
                        Catch ex As Exception
                            AM.Log("#" & CStr(j) & " -> " & ex.Message)
                        End Try
                    Next
                End If

                If Doc Is Nothing Then
                    AM.Log("Active")
                    Doc = Word.ActiveDocument
                End If
            Catch ex As Exception
                AM.Log("Get Doc->" & ex.Message)
            End Try
        End If
        AM.Log("Doc geholt")

        ' Embedded Subjects suchen
        Dim oRange
        Dim oSec
        Try

            ' EmbSubject holds only the last subject found. EmbSubjects is not cleared here, so it
            ' keeps growing over several runs.
            AM.EmbSubject = ""
            ' Wir habens bisher nur für das Standart Template geprüft, ursprünglich.
            For Each oSec In Doc.Sections
                oSec.Range.Select()
                ' Find.Execute is called with MatchCase off and MatchWholeWord on. The text
                ' between the start and end tags becomes the subject, and without an end tag in
                ' the section nothing is collected.
                If CBool(Doc.Application.Selection.Find.Execute("[>REGARDING>]", False, True)) = True Then
                    oRange = oSec.Range
                    oRange.Start = Doc.Application.Selection.Start
                    oSec.Range.Select()
                    If CBool(Doc.Application.Selection.Find.Execute("[<REGARDING<]", False, True)) = True Then
                        oRange.End = Doc.Application.Selection.End
                        AM.EmbSubject = CStr(oRange.Text)
                        ' REGARDING blocks are removed from the letter, but BETREFF blocks below
                        ' only lose their tags.
                        oRange.Delete()
                        AM.EmbSubject = AM.EmbSubject.Replace("[>REGARDING>]", "").Replace("[<REGARDING<]", "").Trim
                        AM.EmbSubjects.Add(AM.EmbSubject)
                    End If
                End If
            Next

            ' Jetzt auch nach deutschen Embsubject-2-Tag suchen
            Try
                For Each oSec In Doc.Sections
                    oSec.Range.Select()
                    If CBool(Doc.Application.Selection.Find.Execute("[>BETREFF>]", False, True)) = True Then
                        oRange = oSec.Range
                        oRange.Start = Doc.Application.Selection.Start
                        oSec.Range.Select()
                        If CBool(Doc.Application.Selection.Find.Execute("[<BETREFF<]", False, True)) = True Then
                            oRange.End = Doc.Application.Selection.End
                            AM.EmbSubject = CStr(oRange.Text)
                            AM.EmbSubject = AM.EmbSubject.Replace("[>BETREFF>]", "").Replace("[<BETREFF<]", "").Trim
                            AM.EmbSubjects.Add(AM.EmbSubject)
                        End If
                    End If
                Next
            Catch ex1 As Exception

            End Try

            ' Jetzt auch noch die Embedded Subjects in Header und Footer löschen
            ' da wir die nicht ersetzen.
            Try
                ' Removes only the first start tag and the first end tag in each section.
                For Each oSec In Doc.Sections
                    oSec.Range.Select()
                    If CBool(Doc.Application.Selection.Find.Execute("[>BETREFF>]", False, True)) = True Then
                        Doc.Application.Selection.Delete()
                    End If
                    oSec.Range.Select()
                    If CBool(Doc.Application.Selection.Find.Execute("[<BETREFF<]", False, True)) = True Then
                        Doc.Application.Selection.Delete()
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex2 As Exception

        End Try

        '#######################################################################################
        '# Aufräumarbeiten
        ' Appendices in TEMP kopieren und in der
        ' final-Datei immportieren
        If ReImpTemps.Count > 0 Or ReImpCode <> "" Then
            Dim VBI As Integer
            Dim ReImpComp As Integer
            ' Only the last project in the collection is restored into.
            For VBI = Doc.VBProject.Collection.Count To Doc.VBProject.Collection.Count
                For ReImpComp = 1 To Doc.VBProject.Collection(VBI).VBComponents.Count
                    Try
                        If Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).type = 100 Then
                            'Clear
                            Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).CodeModule.DeleteLines(1, Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).CodeModule.CountOfLines)
                            'Reimport
                            Doc.VBProject.Collection(VBI).VBComponents(ReImpComp).CodeModule.AddFromString(ReImpCode)
                            Dim i As Integer
                            For i = 0 To MyReferences.Count - 1
                                Try
                                    Doc.VBProject.Collection(VBI).References.AddFromFile(MyReferences(i))
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    Catch

                    End Try
                Next
            Next

            ' The exported .vba files are not deleted here; they stay in the temp folder until
            ' ClearTemplateFolder runs.
            For Each ReImpFile As String In ReImpTemps
                Try
                    If File.Exists(ReImpFile) Then
                        Doc.VBProject.VBComponents.Import(ReImpFile)
                    End If
                Catch ex As Exception

                End Try
            Next
        End If

        ' Saven??
        Try
            Dim tempColl As New ArrayList

            Dim eCount As Integer = Doc.AttachedTemplate.AutoTextEntries.Count
            Dim ei As Integer
            For ei = 1 To eCount
                tempColl.Add(Doc.AttachedTemplate.AutoTextEntries(ei))
            Next
        Catch ex1 As Exception

        End Try
        If SaveIt Then
            AM.Log("Saven")
            Dim FileBase As String = System.Environment.GetEnvironmentVariable("TEMP") & "\_WordConnect\" & AM.AppFramework.CurrentUser.ID.ToString & "\" & TemplateName
            Dim fi As Integer = 1
            ' The name part is built from the current contact whatever the Source was. "[]" only
            ' disappears when Company is empty, and characters not allowed in file names are
            ' stripped from that part only, not from FileBase. From the second file on, "-2",
            ' "-3"... is appended.
            Do While File.Exists(FileBase & Replace("-" & AM.nz(AM.AppState.CurrentContact.FullName, "") & "[" & AM.nz(AM.AppState.CurrentContact.Company, "") & "]" & IIf(fi < 2, "", "-" & fi) & IIf(AM.Config.SaveAsDocX, ".docx", ".doc"), "[]", "").Replace("\", "").Replace("/", "").Replace("*", "").Replace("?", "").Replace(":", "").Replace("!", "").Replace("<", "").Replace(">", "").Replace("|", ""))
                fi += 1
            Loop
            ' This must stay the same expression as the loop condition above, or the chosen name
            ' could already exist.
            WDocSaveName = FileBase & Replace("-" & AM.nz(AM.AppState.CurrentContact.FullName, "") & "[" & AM.nz(AM.AppState.CurrentContact.Company, "") & "]" & IIf(fi < 2, "", "-" & fi) & IIf(AM.Config.SaveAsDocX, ".docx", ".doc"), "[]", "").Replace("\", "").Replace("/", "").Replace("*", "").Replace("?", "").Replace(":", "").Replace("!", "").Replace("<", "").Replace(">", "").Replace("|", "")
            Doc.SaveAs(WDocSaveName)
            Doc.Close(False)
        End If
        Doc = Nothing
        Word = Nothing

        AM.Log("Temp löschen")
        Try
            ' Delete errors are ignored; ClearTemplateFolder removes anything left over the next
            ' time a manager is created.
            File.Delete(TemplateCopy)
        Catch ex1 As Exception

        End Try
        Try
            File.Delete(DataFile)
        Catch ex2 As Exception

        End Try
        AM.Log("Ready")

    End Sub

    ''' <summary>
    ''' Writes a header line and then one line per contact, with fields separated by ";". For two
    ''' fields the header is "F"0;"F"1.
    ''' </summary>
    Private Sub CreateDataFile(ByVal DataFile As String, ByVal Source As enumSource)

        ' Unsere Datenliste generieren
        ' Dafür holen wir alle Daten
        ' die Datenquelle anhand der Einstellung
        Dim Quote As String = Chr(34)
        Dim Contacts As Act.Framework.Contacts.ContactList
        Dim sw As StreamWriter = Nothing
        Try
            AM.Log("StartDataFile")
            ' Und geben unseren Progresshandler an
            RaiseEvent ProgressBar(0)

            Dim CurrentPercent As Integer = 0
            Dim LastPercent As Integer = 0
            Dim k As Integer = 0

            Dim MyRec As Contact
            Dim ContactFieldDesc As ContactFieldDescriptor
            Dim ActPhoneValue As PhoneNumber
            Dim ActFieldValue As String
            Dim ActField As String
            Dim NXL_goes As Integer

            MyRec = AM.AppFramework.Contacts.GetMyRecord

            ' Die Kontakte holen
            ' und eine Datei erzeugen und schreiben
            Select Case Source
                Case enumSource.AllContacts
                    Contacts = AM.AppFramework.Contacts.GetContacts(Nothing)
                Case enumSource.CurrentContact
                    Contacts = AM.AppFramework.Contacts.GetContactAsContactList(AM.AppState.CurrentContact)
                Case enumSource.CurrentLookup
                    Contacts = AM.AppState.CurrentContactList
            End Select
            Me.Contacts = Contacts

            ' Mode 0 uses the StreamWriter default, UTF-8 without a BOM. Any value outside 0 to 6
            ' leaves sw unset.
            Select Case AM.Config.TXTMode
                Case 0
                    sw = New StreamWriter(DataFile)
                Case 1
                    sw = New StreamWriter(DataFile, False, Encoding.Default)
                Case 2
                    sw = New StreamWriter(DataFile, False, Encoding.Unicode)
                Case 3
                    sw = New StreamWriter(DataFile, False, Encoding.ASCII)
                Case 4
                    sw = New StreamWriter(DataFile, False, Encoding.UTF8)
                Case 5
                    sw = New StreamWriter(DataFile, False, Encoding.UTF7)
                Case 6
                    sw = New StreamWriter(DataFile, False, Encoding.BigEndianUnicode)
            End Select


            ' Die Feldliste aufbauen, die wir als Kopfzeile in die Datei 
            ' hineinknallen

            AM.Log("Feldliste aufbauen")
            Dim FeldListe As String
            Try
                FeldListe = ""
                For k = 0 To Fields.Count - 1
                    FeldListe &= Quote & "F" & Quote & k.ToString & ";"
                Next
                If FeldListe.Length > 0 Then FeldListe = FeldListe.Substring(0, FeldListe.Length - 1)
                sw.WriteLine(FeldListe)
            Catch ex As Exception

            End Try
            AM.Log("Feldliste : " & FeldListe)

            AM.Log("Kontakte durchgehen")

            ' Alle Kontakte durchlaufen und eine Datenzeile erzeugen
            For Each oContact As Act.Framework.Contacts.Contact In Contacts
                k += 1

                ' Progressbar updaten
                If Contacts.Count \ 100 Then
                    CurrentPercent = CInt(k \ (Contacts.Count / 100))
                    If CurrentPercent > 100 Then CurrentPercent = 100
                Else
                    CurrentPercent = 0
                End If
                If LastPercent <> CurrentPercent Then
                    RaiseEvent ProgressBar(CurrentPercent)
                    LastPercent = CurrentPercent
                End If

                'Progressbar updaten ende
                FeldListe = ""
                For Each ActField In Fields    ' Die Namen der ausgewählten Felder holen

                    AM.Log("Feld->" & ActField)
                    ' The prefix decides the source: MY_ reads the user's own record, L_ writes
                    ' the field's display name, EMPTY1/EMPTY2 write "EX", and anything else reads
                    ' the current contact. Every branch ends at AppendValue.
                    If ActField.ToUpper.StartsWith("MY_") Then
                        Try
                            ' "___" is turned back into "." to undo GetActField, e.g.
                            ' "My_Contact___Name" looks up "Contact.Name".
                            ContactFieldDesc = AM.AppFramework.Contacts.GetContactFieldDescriptor(ActField.Substring(3).Replace("___", "."), True)
                            If ContactFieldDesc.ACTFieldType = Database.FieldDataType.PhoneNumber Then
                                ActPhoneValue = AM.App.ActFramework.PhoneManager.GetPhoneNumberFieldDescriptor(ActField.Substring(3).Replace("___", ".")).GetValue(MyRec)
                                ActFieldValue = AM.GetFormattedPhoneNumber(ActPhoneValue)
                            ElseIf ContactFieldDesc.ACTFieldType = Database.FieldDataType.Logical Then
                                If AM.nz(ContactFieldDesc.GetValue(MyRec), False) = True Then
                                    ActFieldValue = AM.Config.TrueLabel
                                Else
                                    ActFieldValue = AM.Config.FalseLabel
                                End If
                            Else
                                ActFieldValue = ContactFieldDesc.GetValue(MyRec)
                                ' Company field - person name reversing
                                If ContactFieldDesc.Name = "TBL_CONTACT.COMPANYNAME" _
                                    AndAlso CStr(AM.nz(ActFieldValue, "")).IndexOf(";") > -1 Then
                                    Dim comps() As String
                                    comps = CStr(AM.nz(ActFieldValue, "")).Split(";")
                                    ' A company value "X;Y" is written as "Y X". Only the first
                                    ' two parts are used.
                                    ActFieldValue = comps(1) & " " & comps(0)
                                End If
                                If ContactFieldDesc.Name = "TBL_CONTACT.FULLNAME" _
                                    AndAlso ActFieldValue.IndexOf(",") > -1 Then
                                    Dim PosKomma As Integer = ActFieldValue.LastIndexOf(",")
                                    ' The split is at the last comma and the text after it comes
                                    ' first, e.g. "Doe, Jane" becomes " Jane Doe" with the leading
                                    ' space kept.
                                    ActFieldValue = ActFieldValue.Substring(PosKomma + 1) & " " & ActFieldValue.Substring(0, PosKomma)
                                End If
                            End If
                            GoTo AppendValue
                        Catch ex4 As Exception
                            ' Fehleinschätzung -> Wert ist leer.
                            ' Erstmal, damit die Zeile erzeugt werden kann.
                            ActFieldValue = ""
                            GoTo AppendValue
                        End Try
                    End If

                    If ActField.ToUpper.StartsWith("L_") Then
                        ' Das ist der Datentyp für die Namen der
                        ' Felder - für einen korrekten Seitenkopf
                        ' -> Hat aber irgendein Face als Informationszeile vorm Log
                        Try
                            ContactFieldDesc = AM.AppFramework.Contacts.GetContactFieldDescriptor(ActField.Substring(2).Replace("___", "."), True)
                            ActFieldValue = ContactFieldDesc.DisplayName
                            GoTo AppendValue
                        Catch ex5 As Exception
                            ' Fehleinschätzung -> Wert ist leer.
                            ' Erstmal, damit die Zeile erzeugt werden kann.
                            ActFieldValue = ""
                            GoTo AppendValue
                        End Try
                    End If

                    ' EMPTY1 und EMPTY2 kann es bei AC! sonst nicht geben
                    If ActField.ToUpper = "EMPTY1" Or ActField.ToUpper = "EMPTY2" Then
                        ActFieldValue = "EX"
                        GoTo AppendValue
                    End If

                    Try
                        ContactFieldDesc = AM.AppFramework.Contacts.GetContactFieldDescriptor(ActField.Replace("___", "."), True)
                        If ContactFieldDesc.ACTFieldType = Database.FieldDataType.PhoneNumber Then ' It´s a Phonenumber
                            ActPhoneValue = AM.App.ActFramework.PhoneManager.GetPhoneNumberFieldDescriptor(ActField.Replace("___", ".")).GetValue(oContact)
                            ActFieldValue = AM.GetFormattedPhoneNumber(ActPhoneValue)
                        ElseIf ContactFieldDesc.ACTFieldType = Database.FieldDataType.DateTime Then
                            ActFieldValue = FormatDateTime(ContactFieldDesc.GetValue(oContact), DateFormat.ShortDate)
                        ElseIf ContactFieldDesc.ACTFieldType = Database.FieldDataType.Logical Then
                            If AM.nz(ContactFieldDesc.GetValue(oContact), False) = True Then
                                ActFieldValue = AM.Config.TrueLabel
                            Else
                                ActFieldValue = AM.Config.FalseLabel
                            End If
                        Else
                            ActFieldValue = ContactFieldDesc.GetValue(oContact)
                            ' Company field - person name reversing
                            If ContactFieldDesc.Name = "TBL_CONTACT.COMPANYNAME" _
                                AndAlso CStr(AM.nz(ActFieldValue, "")).IndexOf(";") > -1 Then
                                Dim comps() As String
                                comps = CStr(AM.nz(ActFieldValue, "")).Split(";")
                                ActFieldValue = comps(1) & " " & comps(0)
                            End If
                            If ContactFieldDesc.Name = "TBL_CONTACT.FULLNAME" _
                                AndAlso ActFieldValue.IndexOf(",") > -1 Then
                                Dim PosKomma As Integer = ActFieldValue.LastIndexOf(",")
                                ActFieldValue = ActFieldValue.Substring(PosKomma + 1) & " " & ActFieldValue.Substring(0, PosKomma)
                            End If
                        End If
                    Catch ex2 As Exception
                        ' Fehleinschätzung -> Wert ist leer.
                        ' Erstmal, damit die Zeile erzeugt werden kann.
                        ActFieldValue = ""
                    End Try
' All branches meet here, and a missing value is written as an empty string.
AppendValue:
                    If ActFieldValue Is Nothing Then ActFieldValue = ""

                    ' Die Chars löschen, die Word und Act!-field
                    ' nicht abkönnen
                    ActFieldValue = ActFieldValue.Replace(vbCr, " ")
                    ActFieldValue = ActFieldValue.Replace(vbLf, " ")
                    ActFieldValue = ActFieldValue.Replace(Quote, "")

                    If Not AM.gLicenser.Licensed Then
                        Dim nxl_gay As String = ""
                        For NXL_goes = 0 To ActFieldValue.Length - 1
                            ' Without a licence every fifth character becomes X, e.g. "abcdefghij"
                            ' turns into "abcdXfghiX".
                            If (NXL_goes + 1) Mod 5 = 0 Then
                                nxl_gay &= "X"
                            Else
                                nxl_gay &= ActFieldValue.Substring(NXL_goes, 1)
                            End If
                        Next
                        ActFieldValue = nxl_gay
                    End If

                    FeldListe &= Quote & ActFieldValue & Quote & ";"
                    AM.Log("Wert : " & ActFieldValue)
                Next
                If FeldListe.Length > 0 Then FeldListe = FeldListe.Substring(0, FeldListe.Length - 1)
                sw.WriteLine(FeldListe)
                AM.Log("Line : " & FeldListe)
            Next

            ' Datei schliessen - und RAUS
            sw.Close()
            AM.Log("Schliessen und raus")
            RaiseEvent ProgressBar(100)
        Catch ex As Exception
            ' The data file can be incomplete after this message, and Start goes on with the merge
            ' anyway.
            MsgBox("### CDF -> " & ex.Message)
            AM.Log("Create Fehler : " & ex.Message)
            If Not sw Is Nothing Then sw.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Example: "DOCVARIABLE [ACTFIELD] My:Contact.Name \* MERGEFORMAT" gives "My_Contact___Name",
    ''' because ":" becomes "_", "." becomes "___" and the result is trimmed.
    ''' </summary>
    Public Function GetActField(ByVal DocVariable As String) As String
        ' Übersetzt den Text Field-Text
        ' um Leerzeichen und nicht konforme
        ' Zeichen, sowie unnötige Zeichen zu entfernen

        Dim S_Ret As String ' Das output/der String zum Zurückgeben

        S_Ret = DocVariable

        ' Umbenennung löschen (von Word mitgeliefert)
        S_Ret = S_Ret.Replace("DOCVARIABLE [ACTFIELD]", "")
        S_Ret = S_Ret.Replace("DOCVARIABLE", "")

        ' Das mergeformat sollte sonst eigentlich nicht in der Docvariable stehen
        S_Ret = S_Ret.Replace("\* MERGEFORMAT", "")

        ' Dies kommt oft durch unnötige Formatierungen des Text oder von
        ' Fließtextfeldern setzt sich der String direkt vorm Feld fort. soll nur aber 
        ' das Feld enthalten, daher Suchthroutinen auf das Ende. ACHTUNG - kann bei nicht
        ' übersetzten Feldern auch dazu führen, daß hier Werte vom MERGEFORMAT enthalten sind, solltest
        ' du die folgende Zeichenlimitierungen nutzen, wenn dieser Fall eintritt, dann
        ' Merge-Format entfernen
        ' wenn nicht, das Merge-Format immer stehenlassen - und, hauptsache es funktioniert...
        If S_Ret.IndexOf("\* ") > -1 Then S_Ret = Left(S_Ret, InStr(1, S_Ret, "\* ") - 1)

        ' Doppelpunkt durch Unterstrich ersetzen
        '(Doppelpuntken dürfen keine
        ' Mergefield-Namen enthalten)
        S_Ret = S_Ret.Replace(":", "_")

        ' Punkte durch ___ ersetzen
        ' (Punkte dürfen keine
        ' Mergefield-Namen enthalten)
        S_Ret = S_Ret.Replace(".", "___")

        ' Und runtertrimmen
        S_Ret = S_Ret.Trim()

        ' Datenrückgabe
        GetActField = S_Ret

    End Function

    ''' <summary>
    ''' Every copy gets a new GUID name, so copies never collide. The extension follows SaveAsDocX,
    ''' not the source file. File.Copy needs the folder to exist, which ClearTemplateFolder in the
    ''' constructor makes sure of.
    ''' </summary>
    Public Function GetTemplateCopy(ByVal TemplatePath As String) As String
        ' Erstellt eine Vorlagenkopie und liefert
        ' den Pfad zurück

        ' Die Kopie generieren:
        ' Pfad:
        Dim CopyPath As String = System.Environment.GetEnvironmentVariable("TEMP")
        ' Dateiname
        CopyPath &= "\_WordConnect\" & AM.AppFramework.CurrentUser.ID.ToString & "\" & Guid.NewGuid.ToString & IIf(AM.Config.SaveAsDocX, ".docx", ".doc")

        ' Template kopieren
        System.IO.File.Copy(TemplatePath, CopyPath)

        ' Und Pfad zurückgeben
        Return CopyPath

    End Function

    ''' <summary>
    ''' Deletes only files, not subfolders, and clears attributes first so read-only files can be
    ''' removed too. Files that cannot be deleted, for example while Word has them open, are
    ''' skipped. Letters saved by Start live in this folder as well and are removed too.
    ''' </summary>
    Public Function ClearTemplateFolder()
        ' Leert den Templatecache
        Try
            Dim TempPath As String = System.Environment.GetEnvironmentVariable("TEMP") & "\_WordConnect\" & AM.AppFramework.CurrentUser.ID.ToString
            Dim TempDir As New DirectoryInfo(TempPath)

            'Wenn das Verzeichnis nicht getroffen wurde . . .
            If (Not TempDir.Exists) Then
                'Versuchen es zu erstellen
                TempDir.Create()
            End If

            'Loopen
            Dim FilesToDelete() As FileInfo = TempDir.GetFiles
            Dim FI As FileInfo
            For Each FI In FilesToDelete
                Try
                    SetAttr(FI.FullName, FileAttribute.Normal)
                    FI.Delete()
                Catch ex3 As Exception
                End Try
            Next
        Catch ex2 As Exception
        End Try

    End Function

    Private Sub ShowTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ShowTimer.Elapsed

        Me.ShowTimer.Stop()
        Me.ShowWord()

    End Sub

End Class
