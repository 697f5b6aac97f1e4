Imports System.Windows.Forms
Imports Act.UI

Public Class Plugin
    Implements IPlugin

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the host's logon, logoff and view events.
    ''' </summary>
    Private WithEvents _App As Act.UI.ActApplication
    Private AM As ActManager
    Private FirstTime As Boolean = True

    ''' <summary>
    ''' Every other member uses AM, so it is created here, and the configuration is read at the same
    ''' time.
    ''' </summary>
    Public Sub OnLoad(ByVal actApp As Act.UI.ActApplication) Implements Act.UI.IPlugin.OnLoad
        _App = actApp
        AM = New WordConnect.ActManager(actApp)
        AM.Config.ReadConfig()

    End Sub
    Public Sub OnUnLoad() Implements Act.UI.IPlugin.OnUnLoad

    End Sub
    ''' <summary>
    ''' Shared handler for both toolbar buttons. It warns, in German or English by host language,
    ''' when logon found the key too old, but it still opens the dialog. It can also start Word
    ''' first so that a running instance exists.
    ''' </summary>
    Public Sub ButtonClick(ByVal Text As String)
        If AM.gLicenser.KeyNotValid = True Then
            If AM.GetLanguage() = enumActVersion.German Then
                MsgBox("Ihre Word-Connect Lizenz ist für diese Act Version nicht gültig. Bitte aktualisieren Sie Ihre Lizenz bei Ihrem Händler.", MsgBoxStyle.Exclamation, "Word-Connect")
            Else
                MsgBox("Your Word-Connect license is not valid for this Act version. Please upgrade your license by your local dealer.", MsgBoxStyle.Exclamation, "Word-Connect")
            End If
        End If
        If AM.Config.PreStartOnStartUp Then
            Try
                Try
                    ' GetObject with no path returns a running Word instance and throws if there
                    ' is none, and that exception is what leads to the start-up branch.
                    GetObject(, "WORD.APPLICATION")
                Catch ex As System.Exception
                    Try
                        If AM.Config.PreStartWord Then
                            AM.Log("xPreStartWord")
                            Dim Path As String
                            Path = AM.GetWinWordPath()
                            AM.Log("xPath -> " & Path)
                            ' Shell returns without waiting for Word to be ready, so the second
                            ' GetObject may still fail; that failure is ignored.
                            Shell(Path, AppWinStyle.NormalFocus)
                            AM.Log("xStarted Go On")
                            Try
                                AM.Log("xGetObject 2")
                                GetObject(, "WORD.APPLICATION")
                            Catch
                            End Try
                        End If
                    Catch
                    End Try
                End Try
            Catch ex As Exception
            End Try
        End If
        Dim fM As New formMain(AM)
        ' The dialog is modal and owned by whichever form is active; it is disposed afterwards
        ' because ShowDialog does not dispose it.
        fM.ShowDialog(Form.ActiveForm)
        fM.Dispose()
    End Sub

#Region "ActEvents"

    ''' <summary>
    ''' Runs only for host versions 11 and up. A licensed key is revoked when its major version is
    ''' below the tier of the host, with tiers at 15, 19 and 21, though for 21 and up a key of 20 is
    ''' still accepted. For example, host 16 with key 14 is revoked, and host 12 with key 11 is
    ''' kept.
    ''' </summary>
    Private Sub _App_AfterLogon(ByVal sender As Object, ByVal e As System.EventArgs) Handles _App.AfterLogon

        If Not AM.ActVersion < 11 Then
            If AM.gLicenser.Licensed Then
                If (AM.gLicenser.KeyData.VersionMajor < AM.ActVersion And AM.gLicenser.KeyData.VersionMajor < 11) _
                Or (AM.ActVersion >= 15 And AM.gLicenser.KeyData.VersionMajor < 15) _
                Or (AM.ActVersion >= 19 And AM.gLicenser.KeyData.VersionMajor < 19) _
                Or (AM.ActVersion >= 21 And AM.gLicenser.KeyData.VersionMajor < 20) Then
                    ' Setting False overrides the raw flag, and KeyNotValid makes every later
                    ' button click show the upgrade warning.
                    AM.gLicenser.Licensed = False
                    AM.Log("Key Version not valid for App. Version")
                    AM.gLicenser.KeyNotValid = True
                End If
            End If
        End If

    End Sub

    Private Sub _App_BeforeLogoff(ByVal sender As Object, ByVal e As System.EventArgs) Handles _App.BeforeLogoff

        ' Removes both toolbar buttons added in CurrentViewChanged, matched by the same names.
        AM.RemoveButton(AM(enumNames.ContactDetailToolBar), "WordConnect")
        AM.RemoveButton(AM(enumNames.ContactListToolBar), "WordConnect_List")

    End Sub

    Private Sub _App_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _App.CurrentViewChanged
        Try

            ' FirstTime forces both buttons to be added on the first view change, even if a button
            ' with that name is already present. Later changes add only missing ones, and any
            ' error is ignored.
            If (Not AM.ButtonExists(AM.Item(enumNames.ContactDetailToolBar), "WordConnect")) Or FirstTime Then
                AM.AddButton(AM(enumNames.ContactDetailToolBar), "WordConnect", "WordConnect", "WordConnect", AM.GetIconFromRessource("WordConnect.ico"), New Act.UI.CommandHandler(AddressOf ButtonClick))
            End If
            If (Not AM.ButtonExists(AM.Item(enumNames.ContactListToolBar), "WordConnect_List")) Or FirstTime Then
                AM.AddButton(AM(enumNames.ContactListToolBar), "WordConnect_List", "WordConnect", "WordConnect", AM.GetIconFromRessource("WordConnect.ico"), New Act.UI.CommandHandler(AddressOf ButtonClick))
            End If
            FirstTime = False
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
