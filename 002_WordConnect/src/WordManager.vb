' Controls Word through late-bound COM. CreateWord attaches to Word or starts it, documents are
' opened or added into WDoc, fields are inserted at the selection, and CloseDocAndApp discards the
' document and quits Word when no documents remain. CreateWord must run first, since every other
' call dereferences Word. ShowTimer, once started, stops itself and brings Word forward.
Imports System.Drawing.Image
Imports Microsoft.Win32
Imports System.Security.Cryptography

Public Class WordManager

    Private Word As Object
    Public WDoc As Object
    Public WDocSaveName As String
    Public WithEvents ShowTimer As New System.Timers.Timer

    Sub New()

        ' The timer stays stopped until a caller starts it; Elapsed then fires after 250 ms.
        ShowTimer.Interval = 250
        ShowTimer.Stop()

    End Sub


    Function WordExists() As Boolean
        Try
            Dim wordname As String

            ' Reading Name throws when Word is Nothing or unreachable, which yields False.
            wordname = Word.name
            Return True

        Catch ex As System.Exception
            Return False

        End Try

    End Function

    Sub CreateWord()
        Try
            Try
                ' Without a path, GetObject attaches to a running Word; a new instance starts only
                ' when that throws, and if both fail Word stays unchanged.
                Word = GetObject(, "WORD.APPLICATION")
            Catch ex As System.Exception
                Word = CreateObject("WORD.APPLICATION")
            End Try

        Catch ex As System.Exception
        End Try
    End Sub

    Sub ShowWord()
        Try
            Word.Visible = True
            Word.Activate()
        Catch ex As System.Exception
        End Try
    End Sub

    Sub LoadDoc(ByVal FileName As String)

        ' This call sits outside any Try, so WDoc must already hold an open document; False
        ' discards its unsaved changes.
        WDoc.Close(False)
        WDoc = Word.Documents.Open(FileName)

        Try
            WDoc.ActiveWindow.ActivePane.View.Type = 1
        Catch ex As System.Exception

        End Try
    End Sub

    Public Sub CreateNewDocument()
        WDoc = Word.Documents.Add()
    End Sub
    Sub CloseDocAndApp()
        Try
            WDoc.Close(False)
        Catch ex As System.Exception
        End Try
        WDoc = Nothing
        Try
            ' Word quits only when no documents remain, so an instance holding other documents
            ' keeps running.
            If Word.Documents.Count = 0 Then
                Word.Quit(False)
                Word = Nothing
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Public Function SaveTemplate(ByVal TemplateName As String) As String
        WDoc.SaveAs(WDocSaveName)
        WDoc.Close(0)
        Me.CloseDocAndApp()
        Return WDocSaveName
    End Function

    Public Sub LoadTemplate(ByVal TemplateName As String)

        WDoc = Word.Documents.Open(TemplateName)
        Try
            WDoc.ActiveWindow.ActivePane.View.Type = 1
        Catch ex As System.Exception

        End Try
    End Sub

    Sub InsertField(ByVal Display As String, ByVal Value As String)
        Try
            Dim range As Object = Word.Selection.Range
            Dim field As Object = WDoc.Fields.Add(range, 64, "")

            field.Result.Text = Display
            field.Result.Bold = False
            field.Code.Text = Value
            field.ShowCodes = False

        Catch ex As System.Exception
            Throw

        End Try


    End Sub

    Private Sub ShowTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ShowTimer.Elapsed
        ShowTimer.Stop()
        ShowWord()
    End Sub

End Class
