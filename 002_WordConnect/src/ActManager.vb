Imports Microsoft.Win32

''' <summary>
''' The plug-in's link to its host: the application and its framework, the current contact and
''' lookup, the toolbars, the settings, the licence and the log.
''' </summary>
Public Class ActManager

    ''' <summary>
    ''' Handed to the Licenser together with the key file path when the manager is built.
    ''' </summary>
    Private Const ProductID As Integer = 21

    Public App As Act.UI.ActApplication
    Public Config As Config
    Public gLicenser As Licenser
    Public EmbSubject As String = ""
    Public EmbSubjects As New ArrayList
    Public ShowTree As Boolean = False
    ''' <summary>
    ''' ActFields.GetValue returns this for the name EXCELCONNECT.QUOTENO on an opportunity, so set
    ''' it before that field is read.
    ''' </summary>
    Public QuoteNo As String = ""

    ''' <summary>
    ''' Config is built with this manager while gLicenser is still Nothing, so nothing reached from
    ''' Config's constructor can use the licence yet.
    ''' </summary>
    Public Sub New(ByVal actApp As Act.UI.ActApplication)
        App = actApp
        Config = New Config(Me)
        ' The key file lies beside the INI; without a valid key the plug-in runs as DEMO.
        gLicenser = New Licenser(ProductID, Application.StartupPath & "\PlugIns\WordConnect.key")
    End Sub

    Public ReadOnly Property AppFramework() As Act.Framework.ActFramework
        Get
            Return App.ActFramework
        End Get
    End Property

    Public ReadOnly Property AppState() As Act.UI.ApplicationState
        Get
            Return App.ApplicationState
        End Get
    End Property

    Public ReadOnly Property ActVersion() As Integer
        Get
            ' Only the major part of the host's version, so any two builds of one major release
            ' compare equal.
            Return App.Version.Major
        End Get
    End Property

    ''' <summary>
    ''' The host's toolbar of a view, e.g. AM(enumNames.ContactDetailToolBar); Nothing for a name
    ''' the host has no toolbar for.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Name As enumNames) As ToolStrip
        Get
            ' Name.ToString() gives the enum member's name, so each member must be spelled exactly
            ' as the host names that toolbar.
            Return App.GetToolBar(Name.ToString())
        End Get
    End Property

    Public Function GetLanguage() As enumActVersion
        ' Uses the current UI culture, not the OS culture: "de-AT" and "de-DE" both give German,
        ' and any other language, including the invariant culture, gives US.
        Select Case Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
            Case "de"
                Return enumActVersion.German
            Case "nl"
                Return enumActVersion.Dutch
            Case "fr"
                Return enumActVersion.French
            Case "es"
                Return enumActVersion.Spanish
            Case Else
                Return enumActVersion.US
        End Select
    End Function

    ''' <summary>
    ''' The button's Name is both the key that RemoveButton and ButtonExists look up and the
    ''' argument the Handler receives on a click, so one handler can serve several buttons.
    ''' </summary>
    Public Sub AddButton(ByVal ToolBar As ToolStrip, ByVal Name As String, ByVal Text As String, ByVal ToolTip As String, ByVal Icon As Icon, ByVal Handler As Act.UI.CommandHandler)
        Dim Button As New ToolStripButton(Text, Icon.ToBitmap())
        Button.Name = Name
        Button.ToolTipText = ToolTip
        AddHandler Button.Click, Sub() Handler(Name)
        ToolBar.Items.Add(Button)
    End Sub

    Public Sub RemoveButton(ByVal ToolBar As ToolStrip, ByVal Name As String)
        ToolBar.Items.RemoveByKey(Name)
    End Sub

    Public Function ButtonExists(ByVal ToolBar As ToolStrip, ByVal Name As String) As Boolean
        Return ToolBar.Items.ContainsKey(Name)
    End Function

    Public Function GetIconFromRessource(ByVal Name As String) As Icon
        ' Resources are looked up under the "WordConnect." prefix: "Word.ico" is read as
        ' "WordConnect.Word.ico".
        Return New Icon(GetType(ActManager).Assembly.GetManifestResourceStream("WordConnect." & Name))
    End Function

    Public Sub Log(ByVal Text As String)
        If Config.Log Then
            ' A line is appended only while Config.Log is on. Each line is a 24-hour timestamp, a
            ' space and the text, as the log test matches.
            IO.File.AppendAllText(Application.StartupPath & "\PlugIns\WordConnect.log", Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Text & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' The configured pre-start path wins; else the path registered for Word; else "".
    ''' </summary>
    Public Function GetWinWordPath() As String
        ' Returned as Config holds it; ThePreStartPathIsQuotedOnce expects quotes here even when
        ' the INI had none.
        If Config.PreStartWordPath <> "" Then Return Config.PreStartWordPath
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Winword.exe")
        If Key Is Nothing Then Return ""
        ' The empty name reads the key's default value; nz turns a missing value into "".
        Return CStr(nz(Key.GetValue(""), ""))
    End Function

    Public Function GetTemplateDirectory() As String
        Return App.TemplatesFolder
    End Function

    Public Sub RefreshCurrentView()
        App.RefreshCurrentView()
    End Sub

    Public Function GetFormattedPhoneNumber(ByVal Phone As Act.Framework.Phones.PhoneNumber) As String
        ' A country code 49 and the number 89 1234567 give "+49 89 1234567". With
        ' WithoutCountryCode, or with no country code, only "89 1234567" is returned.
        If Config.WithoutCountryCode Or CStr(nz(Phone.CountryCode, "")) = "" Then Return Phone.Number
        Return "+" & Phone.CountryCode & " " & Phone.Number
    End Function

    ''' <summary>
    ''' Only Nothing and DBNull are replaced; "" and 0 pass through unchanged.
    ''' </summary>
    Public Function nz(ByVal Value As Object, ByVal [Default] As Object) As Object
        If Value Is Nothing OrElse IsDBNull(Value) Then Return [Default]
        Return Value
    End Function

End Class
