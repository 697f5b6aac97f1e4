Imports System.Drawing
Imports Act.Framework.Groups
Imports PureComponents.TreeView
Imports WordConnect

''' <summary>
''' The group pickers behind the dialog's group box: the search dialog with its letter buttons,
''' and the checkbox tree it leads to; both also in their Companies mode.
''' </summary>
Public Class PickerTests

    ''' <summary>
    ''' Dialogs chain here: ClickWordConnect opens formMain, whose step clicks the group box's
    ''' button twice, and each click opens a search dialog answered by the next queued step. Shown
    ''' captures the box after each one, so a pick followed by a Cancel shows whether Cancel clears
    ''' the earlier pick.
    ''' </summary>
    <Fact>
    Public Sub GroupButtonPicksASearchedGroupAndCancelClearsIt()
        Using t As New TestHost()
            Dim Shown As New List(Of String)
            t.WhenShown(Of formMain)(
                Sub(f)
                    ClickButtonOf(f.txtGroup)
                    Shown.Add(f.txtGroup.Text)
                    ClickButtonOf(f.txtGroup)
                    Shown.Add(f.txtGroup.Text)
                    f.Close()
                End Sub)
            t.WhenShown(Of formGroupCompanySearch)(
                Sub(s)
                    ' The lower-case text with a space still finds "Kunden Bayern", so the search
                    ' ignores case and keeps the space as part of the prefix.
                    s.txtSearch.Text = "kunden b"
                    PressEnter(s.txtSearch)
                    s.cmdOK.PerformClick()
                End Sub)
            ' Steps run strictly in queue order, so this step waits for the second search dialog,
            ' which opens only after formMain's step has shown the first result.
            t.WhenShown(Of formGroupCompanySearch)(Sub(s) s.cmdCancel.PerformClick())

            t.ClickWordConnect()

            ' A picked group is shown with a trailing ";", and after Cancel the box is empty
            ' rather than still holding "Kunden Bayern;".
            Assert.Equal({"Kunden Bayern;", ""}, Shown)
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewButtonOpensTheTreeWhoseCheckedGroupsArePickedAndShownCut()
        Using t As New TestHost()
            ' These two long names push the joined text past its limit.
            For Each Name As String In {"Zulieferer aus dem Ausland", "Zuletzt"}
                Dim G As New Group
                G("TBL_GROUP.NAME") = Name
                t.Host.App.ActFramework.Store.Groups.Add(G)
            Next
            Dim Shown As String = ""
            t.WhenShown(Of formMain)(
                Sub(f)
                    ClickButtonOf(f.txtGroup)
                    Shown = f.txtGroup.Text
                    f.Close()
                End Sub)
            ' cmdGoToTree leaves the search dialog for the checkbox tree, which the next queued
            ' step answers.
            t.WhenShown(Of formGroupCompanySearch)(Sub(s) s.cmdGoToTree.PerformClick())
            t.WhenShown(Of formGroupCompanySelector)(
                Sub(s)
                    For Each Name As String In {"Kunden", "Kunden Bayern", "Lieferanten", "Partner", "Zulieferer aus dem Ausland", "Zuletzt"}
                        ' FindNode searches every level, so nested groups such as "Kunden Bayern"
                        ' are checked as well as top-level ones.
                        FindNode(s.Tree.Nodes, Name).Checked = True
                    Next
                    s.cmdOK.PerformClick()
                End Sub)

            ' Joined lengths run 7, 21, 33, 41, then 68 once "Zulieferer aus dem Ausland;" (27
            ' characters) is added, so "Zuletzt" never appears.
            t.ClickWordConnect()

            ' The names stop after the one that passes 60 characters.
            Assert.Equal("Kunden;Kunden Bayern;Lieferanten;Partner;Zulieferer aus dem Ausland;", Shown)
        End Using
    End Sub

    <Fact>
    Public Sub SearchListsNamesStartingWithTheTextAndReturnsTheChosenRow()
        Using t As New TestHost()
            Dim AM As New ActManager(t.Host.App)
            Dim s As New formGroupCompanySearch(AM, formGroupCompanySearch.enumSelectorMode.Groups)
            s.Show()
            ' The letter button alone fills the search box with "K" and lists every group starting
            ' with it, without Enter.
            s.UiButton10.PerformClick()
            Assert.Equal("K", s.txtSearch.Text)
            Assert.Equal({"Kunden", "Kunden Bayern"}, Column(s.Grid, 1))
            ' Blank text, searched by button or Enter, leaves the K list as it was.
            s.txtSearch.Text = "  "
            ClickButtonOf(s.txtSearch)
            PressEnter(s.txtSearch)
            Assert.Equal({"Kunden", "Kunden Bayern"}, Column(s.Grid, 1))
            s.txtSearch.Text = "part"
            ClickButtonOf(s.txtSearch)
            ' The double-click takes the grid's current row, the only "part" match, and closes the
            ' dialog with OK.
            DoubleClick(s.Grid)
            Assert.Equal(DialogResult.OK, s.DialogResult)
            Assert.Equal("Partner", s.ReturnedGroups.Single().Name)

            Dim c As New formGroupCompanySearch(AM, formGroupCompanySearch.enumSelectorMode.Companies)
            c.Show()
            ' In Companies mode the same dialog lists companies, here both "Muster" ones.
            c.UiButton12.PerformClick()
            Assert.Equal({"Muster GmbH", "Muster GmbH Berlin"}, Column(c.Grid, 1))
            ' Row 1 is the second listed company, and OK returns that row rather than the first.
            c.Grid.Row = 1
            c.cmdOK.PerformClick()
            Assert.Equal("Muster GmbH Berlin", c.ReturnedCompanies.Single().Name)
        End Using
    End Sub

    <Fact>
    Public Sub TreeNestsSubgroupsAndSplitsALevelOverTheLimitByLetter()
        Using t As New TestHost()
            Dim G As New Group
            ' A name starting with a digit sorts before the letters at the top level and, once the
            ' level is split, lands in the "*" node.
            G("TBL_GROUP.NAME") = "4 Sterne"
            t.Host.App.ActFramework.Store.Groups.Add(G)
            Dim AM As New ActManager(t.Host.App)
            Dim s As New formGroupCompanySelector(AM, formGroupCompanySelector.enumSelectorMode.Groups)
            s.Show()
            ' One root node without a checkbox holds the top level.
            Assert.False(s.Tree.Nodes.Single().CheckBoxVisible)
            Assert.Equal({"4 Sterne", "Kunden", "Lieferanten", "Partner"}, s.Tree.Nodes(0).Nodes.Select(Function(n) n.Text))
            Assert.Equal("Kunden Bayern", FindNode(s.Tree.Nodes, "Kunden").Nodes.Single().Text)
            Assert.Equal("Kunden in Bayern", FindNode(s.Tree.Nodes, "Kunden Bayern").Tooltip)

            ' The limit of 3 is below the four top-level groups, and a new selector is built so
            ' its tree is made under that limit.
            AM.Config.TreeLimit = 3
            s = New formGroupCompanySelector(AM, formGroupCompanySelector.enumSelectorMode.Groups)
            s.Show()
            Dim Root As Node = s.Tree.Nodes(0)
            ' 27 nodes: A to Z, then "*" for names not starting with a letter.
            Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWXYZ*", String.Concat(Root.Nodes.Select(Function(n) n.Text)))
            Assert.All(Root.Nodes, Sub(n) Assert.False(n.CheckBoxVisible))
            ' Index 10 is K, 15 is P and 26 is "*"; subgroups still nest under their parent inside
            ' the letter node, and a letter with no groups, such as A, stays as an empty node.
            Assert.Equal("Kunden", Root.Nodes(10).Nodes.Single().Text)
            Assert.Equal("Kunden Bayern", Root.Nodes(10).Nodes(0).Nodes.Single().Text)
            Assert.Equal("Partner", Root.Nodes(15).Nodes.Single().Text)
            Assert.Equal("4 Sterne", Root.Nodes(26).Nodes.Single().Text)
            Assert.Equal(0, Root.Nodes(0).GetNodeCount())
        End Using
    End Sub

    <Fact>
    Public Sub CompanyTreeShowsSubCompaniesWithPostalCodeAndCity()
        Using t As New TestHost()
            Dim s As New formGroupCompanySelector(New ActManager(t.Host.App), formGroupCompanySelector.enumSelectorMode.Companies)
            s.Show()
            ' Top-level companies appear in name order, with sub-companies only beneath their
            ' parent.
            Assert.Equal({"Acme Ltd", "Muster GmbH"}, s.Tree.Nodes(0).Nodes.Select(Function(n) n.Text))
            Dim Berlin As Node = FindNode(s.Tree.Nodes, "Muster GmbH").Nodes.Single()
            Assert.Equal("Muster GmbH Berlin", Berlin.Text)
            Assert.Equal("10115 Berlin", Berlin.Tooltip)
            ' Checking only the nested node returns just that company, not its parent.
            Berlin.Checked = True
            s.cmdOK.PerformClick()
            Assert.Equal("Muster GmbH Berlin", s.ReturnedCompanies.Single().Name)
        End Using
    End Sub

    <Fact>
    Public Sub FlagsMarkWhatWasAddedToOrRemovedFromTheStartSet()
        Using t As New TestHost()
            Dim AM As New ActManager(t.Host.App)
            Dim Kunden As GroupList = AM.AppFramework.Groups.GetGroupsByID(Nothing, {New Guid("33333333-0000-0000-0000-000000000001")})
            ' Passing a GroupList instead of a mode pre-checks those groups and makes them the
            ' start set the flags compare against.
            Dim s As New formGroupCompanySelector(AM, Kunden)
            s.Show()
            Dim K As Node = FindNode(s.Tree.Nodes, "Kunden"), P As Node = FindNode(s.Tree.Nodes, "Partner")
            Assert.True(K.Checked)
            Assert.False(K.FlagVisible)

            ' Unchecking a start-set node shows a red "R"; checking it again hides the flag, so
            ' flags show only differences from the start set.
            K.Checked = False
            Assert.True(K.FlagVisible)
            Assert.Equal("R", K.Flag.Data)
            Assert.Equal(Color.Red, K.Flag.Color)
            K.Checked = True
            Assert.False(K.FlagVisible)
            ' A node outside the start set gets a green "A" when checked, hidden again when
            ' unchecked.
            P.Checked = True
            Assert.True(P.FlagVisible)
            Assert.Equal("A", P.Flag.Data)
            Assert.Equal(Color.Green, P.Flag.Color)
            P.Checked = False
            Assert.False(P.FlagVisible)

            K.Checked = False
            P.Checked = True
            s.cmdOK.PerformClick()
            ' Only what is checked at OK is returned: the unchecked start group is left out.
            Assert.Equal("Partner", s.ReturnedGroups.Single().Name)
        End Using
    End Sub

    <Fact>
    Public Sub TreeSearchMatchesLikePatternsAndEnterMovesOnAndWraps()
        Using t As New TestHost()
            Dim s As New formGroupCompanySelector(New ActManager(t.Host.App), formGroupCompanySelector.enumSelectorMode.Groups)
            s.Show()
            Dim Hits As New List(Of String)
            s.txtSearch.Text = "kunden*"
            ' Three Enters over two matches: the third wraps back to "Kunden".
            For i As Integer = 1 To 3
                PressEnter(s.txtSearch)
                Hits.Add(s.Tree.SelectedNode.Text)
            Next
            ' A changed text starts again at the first match.
            s.txtSearch.Text = "KUNDEN*"
            ' The upper-case pattern still matches, so the pattern match ignores case.
            PressEnter(s.txtSearch)
            Hits.Add(s.Tree.SelectedNode.Text)
            s.txtSearch.Text = "?artner"
            ' The button searches just as Enter does, and "?" stands for one character.
            ClickButtonOf(s.txtSearch)
            Hits.Add(s.Tree.SelectedNode.Text)

            Assert.Equal({"Kunden", "Kunden Bayern", "Kunden", "Kunden", "Partner"}, Hits)
        End Using
    End Sub

End Class
