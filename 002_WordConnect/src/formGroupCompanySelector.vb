' A dialog shows Act groups or companies as a checkable tree and hands back the records the user
' checked. The constructors set the mode and can pass a preselected list. On Load, GetIDList
' records the preselected IDs, InitForm sets captions and icons, and InitTree loads the top-level
' records sorted by name. BuildNodes then builds the tree recursively, checking nodes whose ID is
' in IDs and passing crowded levels to InsertIndex for letter buckets. On OK, ApplyChanges refills
' IDs from the checked nodes and loads ReturnedGroups or ReturnedCompanies, which stay Nothing on
' cancel or when nothing is checked.
Imports System.Data
Imports System.Data.SqlClient
Imports Act.Framework
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Persons
Imports Act.Shared
Imports Act.Shared.Collections
Imports System.Collections
Imports PureComponents.TreeView.Licensing
Imports PureComponents.TreeView
Imports Janus.Windows.GridEX
Imports System.ComponentModel


Public Class formGroupCompanySelector
    Inherits System.Windows.Forms.Form

#Region "Private / Enum"
    Public Enum enumSelectorMode
        Groups = 0
        Companies = 1
    End Enum
#End Region

#Region "Private Members"

    ''' <summary>
    ''' Decides which lists, field descriptors, icons and strings are used everywhere; it is Groups
    ''' (0) when the parameterless constructor runs.
    ''' </summary>
    Private SelectorMode As enumSelectorMode

    'List-Objects
    Private Gs As GroupList
    ''' <summary>
    ''' Gs and Cs first hold the preselected list given to the constructor, which GetIDList reads on
    ''' Load; InitTree then overwrites them with the top-level list.
    ''' </summary>
    Private Cs As CompanyList

    'Objects
    Private G As Group
    ''' <summary>
    ''' Shared loop variables for BuildNodes and GetIDList; each iteration reassigns them, so
    ''' recursive calls that overwrite them do not disturb the caller's loop.
    ''' </summary>
    Private C As Company

    'Classes
    Private AM As ActManager
    ''' <summary>
    ''' Holds the preselected IDs from Load until OK, and BuildNodes and Tree_AfterNodeCheck compare
    ''' against that original set; ApplyChanges then reuses it for the checked IDs.
    ''' </summary>
    Private IDs As ArrayList

    Private RootText As String
    ''' <summary>
    ''' First match found by the current Search pass; once set, every level of the recursion stops.
    ''' </summary>
    Private FoundNode As Node

    Private sfc As CompanyFieldDescriptor
    Private sfg As GroupFieldDescriptor
    ''' <summary>
    ''' One-element sort array reused for the top-level and sub-list queries, so children are
    ''' ordered by name like the roots.
    ''' </summary>
    Private sCriteria(0) As SortCriteria
    ''' <summary>
    ''' Nodes already matched since the search text last changed, so repeated searches step on to
    ''' the next match.
    ''' </summary>
    Private colSearch As New ArrayList

#End Region

#Region "Public Members"
    Public ReturnedGroups As GroupList
    Public ReturnedCompanies As CompanyList
#End Region

#Region "New"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
#End Region

#Region "New based on Groups"
    ''' <summary>
    ''' No preselected list is passed, so GetIDList returns an empty list and no node starts
    ''' checked.
    ''' </summary>
    Public Sub New(ByVal ActManager As ActManager, ByVal Mode As enumSelectorMode)
        MyBase.New()
        PureComponents.TreeView.Licensing.RunTimeLicenseKey = "YOUR-RUNTIME-LICENSE-KEY"

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Gs = Nothing
        Cs = Nothing
        SelectorMode = Mode
        AM = ActManager

    End Sub

    ''' <summary>
    ''' The given groups become the preselection and appear checked once the tree is built.
    ''' </summary>
    Public Sub New(ByVal ActManager As ActManager, ByVal Groups As GroupList)
        MyBase.New()
        PureComponents.TreeView.Licensing.RunTimeLicenseKey = "YOUR-RUNTIME-LICENSE-KEY"

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Gs = Groups
        SelectorMode = enumSelectorMode.Groups
        AM = ActManager
    End Sub

#End Region

#Region "New based on Companies"
    Public Sub New(ByVal ActManager As ActManager, ByVal Companies As CompanyList)
        MyBase.New()
        PureComponents.TreeView.Licensing.RunTimeLicenseKey = "YOUR-RUNTIME-LICENSE-KEY"

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Cs = Companies
        SelectorMode = enumSelectorMode.Companies
        AM = ActManager
    End Sub

#End Region

#Region "Form Load"
    Private Sub formGroupCompanySelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetIDList must run before InitTree, because InitTree replaces Gs and Cs with the
        ' top-level lists.
        IDs = GetIDList()
        InitForm()
        InitTree()
    End Sub
#End Region

#Region "Form Init"
    Private Sub InitForm()
        If SelectorMode = enumSelectorMode.Companies Then
            Text = GetString(30)
            Icon = AM.GetIconFromRessource("CompanyList.ico")
            ImageList.Images.Add(AM.GetIconFromRessource("CompanyList.ico"))
            ImageList.Images.Add(AM.GetIconFromRessource("Company.ico"))
            RootText = GetString(28)
        Else
            Text = GetString(31)
            Icon = AM.GetIconFromRessource("GroupList.ico")
            ImageList.Images.Add(AM.GetIconFromRessource("GroupList.ico"))
            ImageList.Images.Add(AM.GetIconFromRessource("Group.ico"))
            RootText = GetString(29)
        End If
        cmdCancel.Text = GetString(5)
        cmdOK.Text = GetString(32)
        ' Setting TopMost and clearing it again brings the dialog to the front without leaving it
        ' on top of other windows.
        Activate()
        TopMost = True
        TopMost = False
    End Sub

    Private Sub InitTree()
        Me.Cursor = Cursors.WaitCursor
        Tree.BeginInit()
        Tree.ClearNodeKeys()

        If SelectorMode = enumSelectorMode.Companies Then
            sfc = AM.AppFramework.Companies.GetCompanyFieldDescriptor("TBL_COMPANY.NAME", True)
            sCriteria(0) = New SortCriteria(sfc, ListSortDirection.Ascending)
            Cs = AM.AppFramework.Companies.GetTopLevelCompanies(sCriteria)
        Else
            sfg = AM.AppFramework.Groups.GetGroupFieldDescriptor("TBL_GROUP.NAME", True)
            sCriteria(0) = New SortCriteria(sfg, ListSortDirection.Ascending)
            Gs = AM.AppFramework.Groups.GetTopLevelGroups(sCriteria)
        End If

        Dim RootNode As New Node

        RootNode.Text = RootText
        RootNode.ImageIndex = 0
        ' BuildNodes adds only records whose ParentID equals the parent node's Tag, so only
        ' records with an empty ParentID appear directly under the root.
        RootNode.Tag = Guid.Empty
        RootNode.CheckBoxVisible = False
        Tree.Nodes.Add(RootNode)

        If SelectorMode = enumSelectorMode.Companies Then
            BuildNodes(RootNode, Cs)
        Else
            BuildNodes(RootNode, Gs)
        End If

        RootNode.Expand()
        Tree.EndInit()
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "BuildNodes"

    ''' <summary>
    ''' Walks the list depth first, fetching each subgroup list as it goes with the shared sort
    ''' criteria. After this level is filled, a level with more than TreeLimit children is regrouped
    ''' into letter buckets; for example, a limit of 50 and 60 children gives an index.
    ''' </summary>
    Private Sub BuildNodes(ByVal ParentNode As Node, ByVal Gs As GroupList)
        Dim Node As Node


        For Each G In Gs
            If G.ParentID.Equals(ParentNode.Tag) Then
                Node = New Node
                Node.Text = G.Name
                Node.Tag = G.ID
                Node.ImageIndex = 1
                Node.FlagVisible = False
                ' nz turns a missing description into "" before the tooltip is trimmed.
                Node.Tooltip = CStr(AM.nz(G.Fields("TBL_GROUP.DESCRIPTION", True), "")).Trim
                If IDs.Contains(G.ID) Then
                    Node.Checked = True
                Else
                    Node.Checked = False
                End If
                ParentNode.Nodes.Add(Node)
                If G.HasSubGroups Then
                    BuildNodes(Node, AM.AppFramework.Groups.GetSubGroups(G, sCriteria))
                End If
            End If
        Next

        If ParentNode.Nodes.Count > AM.Config.TreeLimit Then
            InsertIndex(ParentNode)
        End If

    End Sub

    Private Sub BuildNodes(ByVal ParentNode As Node, ByVal Cs As CompanyList)
        Dim Node As Node

        For Each C In Cs
            If C.ParentID.Equals(ParentNode.Tag) Then
                Node = New Node
                Node.Text = C.Name
                Node.Tag = C.ID
                Node.ImageIndex = 1
                Node.FlagVisible = False
                ' Postal code and city are joined by a space and trimmed, so a missing part leaves
                ' no stray space.
                Node.Tooltip = CStr(AM.nz(C.Fields("TBL_COMPANY.BUSINESS_POSTALCODE", True), "") & " " & AM.nz(C.Fields("TBL_COMPANY.BUSINESS_CITY", True), "")).Trim()
                If IDs.Contains(C.ID) Then
                    Node.Checked = True
                Else
                    Node.Checked = False
                End If
                ParentNode.Nodes.Add(Node)
                If C.HasSubCompanies Then
                    BuildNodes(Node, AM.AppFramework.Companies.GetSubCompanies(C, sCriteria))
                End If
            End If
        Next

        If ParentNode.Nodes.Count > AM.Config.TreeLimit Then
            InsertIndex(ParentNode)
        End If

    End Sub

#End Region

#Region "InsertIndex"

    ''' <summary>
    ''' Appends the 27 bucket nodes after the existing children, then moves each original child
    ''' under the bucket for its first letter.
    ''' </summary>
    Private Function InsertIndex(ByVal IndexNode As Node)
        Dim IndexChar() As Node
        Dim Letters As String
        Dim i As Integer
        Dim n As Integer
        Dim node As Node

        ' Upper bound 26 gives 27 slots, indices 0 to 26, one per character in Letters.
        ReDim IndexChar(26)

        Letters = "ABCDEFGHIJKLMNOPQRSTUVWXYZ*"
        For i = 0 To Letters.Length - 1
            Dim LetterNode As New Node
            LetterNode.Text = Letters.Substring(i, 1)
            LetterNode.Tag = Guid.Empty
            LetterNode.ImageIndex = 0
            LetterNode.FlagVisible = False
            LetterNode.Tooltip = ""
            LetterNode.CheckBoxVisible = False
            IndexNode.Nodes.Add(LetterNode)
            IndexChar(i) = LetterNode
        Next

        ' Starts at the last original child: with 60 children the count becomes 87, so n runs from
        ' 87 - 28 = 59 down to 0 and never visits the bucket nodes.
        For n = IndexNode.Nodes.Count - (Letters.Length + 1) To 0 Step -1
            node = IndexNode.Nodes(n)
            ' Index-Buchstabe ermitteln
            i = Asc(node.Text.ToUpper().Substring(0, 1)) - 65
            If i < 0 Or i > 25 Then
                i = 26
            End If
            node.Parent = IndexChar(i)
        Next
    End Function

#End Region

#Region "Get IDs"
    ''' <summary>
    ''' Returns the IDs of the list passed to the constructor, or an empty list when none was given.
    ''' </summary>
    Private Function GetIDList() As ArrayList
        Dim ret As New ArrayList
        If SelectorMode = enumSelectorMode.Companies Then
            If Not Cs Is Nothing Then
                For Each C In Cs
                    ret.Add(C.ID)
                Next
            End If
        Else
            If Not Gs Is Nothing Then
                For Each G In Gs
                    ret.Add(G.ID)
                Next
            End If
        End If
        Return ret
    End Function
#End Region

#Region "Tree Events"
    Private Sub Tree_AfterNodeCheck(ByVal oNode As PureComponents.TreeView.Node) Handles Tree.AfterNodeCheck
        ' The flag is cleared first, so a node that is toggled back to its original state loses
        ' its mark. Green "A" marks a new selection; red "R" marks a preselected record that was
        ' unchecked.
        oNode.FlagVisible = False
        If oNode.Checked Then
            If Not IDs.Contains(oNode.Tag) Then
                oNode.FlagVisible = True
                oNode.Flag.Data = "A"
                oNode.Flag.FlagStyle = NodeFlagStyle.Circle
                oNode.Flag.Color = Color.Green
            End If
        Else
            If IDs.Contains(oNode.Tag) Then
                oNode.FlagVisible = True
                oNode.Flag.Data = "R"
                oNode.Flag.FlagStyle = NodeFlagStyle.Circle
                oNode.Flag.Color = Color.Red
            End If
        End If
    End Sub

#End Region

#Region "Search"
    ''' <summary>
    ''' Searches depth first with the VB Like operator on trimmed, upper-cased text, so wildcards
    ''' such as "AB*" work regardless of case. Matches already in colSearch are skipped, which moves
    ''' the selection on to the next hit.
    ''' </summary>
    Private Sub Search(ByVal Nodes As NodeCollection)
        'Recursive search                
        If txtSearch.Text = "" Then Exit Sub
        For Each oNode As Node In Nodes
            If Not FoundNode Is Nothing Then Exit Sub
            If oNode.Text.Trim.ToUpper Like txtSearch.Text.Trim.ToUpper Then
                If Not colSearch.Contains(oNode) Then
                    FoundNode = oNode
                    SuspendLayout()
                    Tree.HideSelection = True
                    oNode.Select()
                    ' Moving the selection up to 20 nodes forward and then back to the match
                    ' scrolls the nodes below it into view; the empty Catch ignores the error
                    ' raised when no next node exists.
                    For i As Integer = 1 To 20
                        Try
                            Tree.SelectedNode = Tree.SelectedNode.NextNode
                        Catch ex As Exception
                        End Try
                    Next
                    oNode.Select()
                    Tree.HideSelection = False
                    ResumeLayout()
                    colSearch.Add(oNode)
                    Exit For
                End If
            End If

            ' Children are searched only while no match has been found, since a match leaves the
            ' loop through Exit For.
            If oNode.GetNodeCount > 0 Then
                Search(oNode.Nodes)
            End If
        Next
    End Sub


    ''' <summary>
    ''' If no new match turns up but earlier ones exist, the history is cleared and the search runs
    ''' again, wrapping around to the first match.
    ''' </summary>
    Private Sub StartSearch()
        FoundNode = Nothing
        Search(Tree.Nodes)

        If FoundNode Is Nothing And colSearch.Count > 0 Then
            colSearch.Clear()
            Search(Tree.Nodes)
        End If

    End Sub

    Private Sub txtSearch_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.ButtonClick
        StartSearch()
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Enter Then StartSearch()
    End Sub

#End Region

#Region "Cmd Cancel"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' ReturnedGroups and ReturnedCompanies are left untouched on cancel.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
#End Region

#Region "Cmd OK"
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Cursor = Cursors.WaitCursor
        ' ApplyChanges runs before the result is set, so the returned lists are filled by the time
        ' the caller sees OK.
        ApplyChanges()
        DialogResult = DialogResult.OK
        Me.Cursor = Cursors.Default
        Close()
    End Sub
#End Region

#Region "Functions and Procedures"
    Private Sub ApplyChanges()
        ' Clearing IDs drops the original selection; Tree_AfterNodeCheck compares against IDs, so
        ' its flags no longer reflect the starting state after this point.
        IDs.Clear()

        'Alle Ausgewählten Gruppen ermitteln
        GetSelectedOnes(Tree.Nodes)

        If IDs.Count > 0 Then
            ' Copies the checked IDs into a Guid array for the framework's lookup by ID.
            Dim SelectedIDs(IDs.Count - 1) As Guid
            Dim i As Integer
            For i = 0 To IDs.Count - 1
                SelectedIDs(i) = CType(IDs.Item(i), Guid)
            Next

            'Alle Gruppen nach diesen Kriterien aus Datenbank holen
            If SelectorMode = enumSelectorMode.Companies Then
                ReturnedCompanies = AM.AppFramework.Companies.GetCompaniesByID(Nothing, SelectedIDs)
            Else
                ReturnedGroups = AM.AppFramework.Groups.GetGroupsByID(Nothing, SelectedIDs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the Tag of every checked node at any depth, including nodes moved under letter
    ''' buckets.
    ''' </summary>
    Private Sub GetSelectedOnes(ByVal Nodes As NodeCollection)

        'Recursive loop to put together an id list

        For Each oNode As Node In Nodes
            If oNode.Checked Then
                IDs.Add(oNode.Tag)
            End If
            If oNode.GetNodeCount > 0 Then
                GetSelectedOnes(oNode.Nodes)
            End If
        Next

    End Sub
#End Region

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        ' New search text resets the match history, so the next search starts again from the top.
        colSearch.Clear()
    End Sub

    Private Sub txtSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.Click

    End Sub
End Class
