Imports System.Reflection
Imports Janus.Windows.GridEX.EditControls
Imports PureComponents.TreeView

''' <summary>What a user does to the stand-in controls, for the tests: the clicks, the protected
''' event methods a key or a double-click would call, and a few lookups.</summary>
Module Ui

    Private Sub Raise(ByVal Target As Control, ByVal Method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {e})
    End Sub

    Sub ClickButtonOf(ByVal Box As EditBox)
        Box.Controls.OfType(Of Button).Single().PerformClick()
    End Sub

    ''' <summary>Enter in the box's text box: its KeyDown, then its KeyPress.</summary>
    Sub PressEnter(ByVal Box As EditBox)
        Dim Text As TextBox = Box.Controls.OfType(Of TextBox).Single()
        Raise(Text, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Raise(Text, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>A click on the grid's current row.</summary>
    Sub Click(ByVal Grid As Janus.Windows.GridEX.GridEX)
        Raise(Grid, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>A double-click on the grid's current row.</summary>
    Sub DoubleClick(ByVal Grid As Janus.Windows.GridEX.GridEX)
        Raise(Grid, "OnDoubleClick", EventArgs.Empty)
    End Sub

    Function PrivateField(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target)
    End Function

    ''' <summary>The values of a grid's column in the shown order.</summary>
    Function Column(ByVal Grid As Janus.Windows.GridEX.GridEX, ByVal Index As Integer) As List(Of String)
        Dim Values As New List(Of String)
        Dim Keep As Integer = Grid.Row
        Dim i As Integer = 0
        Do
            Grid.Row = i
            If Grid.Row <> i Then Exit Do
            Values.Add(CStr(Grid.GetValue(Index)))
            i += 1
        Loop
        Grid.Row = Keep
        Return Values
    End Function

    Function FindNode(ByVal Nodes As NodeCollection, ByVal Text As String) As Node
        For Each n As Node In Nodes
            If n.Text = Text Then Return n
            Dim Found As Node = FindNode(n.Nodes, Text)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>Lets the message loop run until the condition holds (at most 10 seconds).</summary>
    Sub WaitUntil(ByVal Condition As Func(Of Boolean))
        Dim Deadline As Date = Now.AddSeconds(10)
        Do Until Condition()
            If Now > Deadline Then Throw New TimeoutException("The condition did not come true.")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

End Module
