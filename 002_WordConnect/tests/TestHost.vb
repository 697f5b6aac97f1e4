Imports ActHost
Imports Act.Framework.Contacts

''' <summary>
''' Drives the host stand-in in-process as a user would: a copy of the sample database in a folder
''' of its own, a fresh PlugIns\WordConnect.ini beside the tests, the WordConnect plug-in loaded and
''' the host's window shown. Dialogs that open modally are answered by the steps queued with
''' WhenShown and WhenMessage, in order.
''' </summary>
Public Class TestHost
    Implements IDisposable

    Public Shared ReadOnly PlugIns As String = Path.Combine(Application.StartupPath, "PlugIns")
    Public Shared ReadOnly IniFile As String = Path.Combine(PlugIns, "WordConnect.ini")
    Public Const NoPicker As String = "[Config]" & vbCrLf & "ShowTemplateDialog=0" & vbCrLf

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "wctest-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Host As HostForm
    Public ReadOnly Plugin As New WordConnect.Plugin
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Steps As New Queue(Of KeyValuePair(Of Func(Of Form), Action(Of Form)))
    Private WithEvents Ticker As New Timer With {.Interval = 50}
    Private Deadline As Date
    Private Failure As Exception

    Public Sub New(Optional ByVal Ini As String = NoPicker)
        For Each f As String In Directory.GetFiles(Path.Combine(HostForm.InstallFolder, "sample"), "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(Folder, f.Substring(Path.Combine(HostForm.InstallFolder, "sample").Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        Directory.CreateDirectory(PlugIns)
        File.WriteAllText(IniFile, Ini)
        Host = New HostForm(Path.Combine(Folder, "Sample.xml"))
        Host.LoadPlugins(Plugin)
        Host.Show()
        Application.DoEvents()
    End Sub

    Public ReadOnly Property Templates() As String
        Get
            Return Path.Combine(Folder, "Templates")
        End Get
    End Property

    Public Function Contact(ByVal FullName As String) As Contact
        Return Host.App.ActFramework.Contacts.GetContacts(Nothing).First(Function(c) c.FullName = FullName)
    End Function

    ''' <summary>Runs the action on the first visible form of type T once it is shown.</summary>
    Public Sub WhenShown(Of T As Form)(ByVal Action As Action(Of T))
        Enqueue(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible), Sub(f) Action(CType(f, T)))
    End Sub

    ''' <summary>Runs the action on the first visible form whose class has this name once it is shown.</summary>
    Public Sub WhenShown(ByVal TypeName As String, ByVal Action As Action(Of Form))
        Enqueue(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = TypeName), Action)
    End Sub

    ''' <summary>Records the text of the next message box and answers it.</summary>
    Public Sub WhenMessage(ByVal Answer As DialogResult)
        WhenShown("MessageBoxForm",
                Sub(f)
                    Messages.Add(CStr(PrivateField(f, "msgbox_text")))
                    f.DialogResult = Answer
                End Sub)
    End Sub

    ''' <summary>Answers the next input box with the text.</summary>
    Public Sub WhenInput(ByVal Text As String)
        Enqueue(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType() Is GetType(Form) AndAlso f.Controls.OfType(Of TextBox).Any()),
                Sub(f)
                    f.Controls.OfType(Of TextBox).First().Text = Text
                    f.AcceptButton.PerformClick()
                End Sub)
    End Sub

    Private Sub Enqueue(ByVal Find As Func(Of Form), ByVal Action As Action(Of Form))
        Steps.Enqueue(New KeyValuePair(Of Func(Of Form), Action(Of Form))(Find, Action))
        Deadline = Now.AddSeconds(30)
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        If Steps.Count = 0 Then
            Ticker.Stop()
        ElseIf Now > Deadline Then
            Fail(New TimeoutException("A dialog did not come or did not close."))
        Else
            Dim found As Form = Steps.Peek().Key.Invoke()
            If found IsNot Nothing Then
                ' The action runs after this tick, since Mono fires no tick of a timer still in its
                ' handler, and the action may open a modal dialog whose steps follow.
                Dim Action As Action(Of Form) = Steps.Dequeue().Value
                found.BeginInvoke(
                    Sub()
                        Try
                            Action(found)
                        Catch ex As Exception
                            Fail(ex)
                        End Try
                    End Sub)
            End If
        End If
    End Sub

    ''' <summary>Keeps the first failure and closes the open dialogs, so the test ends and reports it.</summary>
    Private Sub Fail(ByVal ex As Exception)
        If Failure Is Nothing Then Failure = ex
        Ticker.Stop()
        Steps.Clear()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot Host).ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Clicks the plug-in's button on the shown view's toolbar and returns when every
    ''' queued step has run.</summary>
    Public Sub ClickWordConnect()
        If Host.CurrentView = HostForm.ListView Then
            Host.ListToolBar.Items("WordConnect_List").PerformClick()
        Else
            Host.DetailToolBar.Items("WordConnect").PerformClick()
        End If
        If Failure IsNot Nothing Then Throw New Exception("A dialog step failed.", Failure)
        Assert.Equal(0, Steps.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot Host).ToList()
            f.Close()
        Next
        Host.Close()
        Directory.Delete(Folder, True)
        File.Delete(IniFile)
    End Sub

End Class
