''' <summary>
''' Config as the plug-in creates it: its settings in PlugIns\WordConnect.ini through the kernel32
''' profile functions, and the stored passwords.
''' </summary>
Public Class ConfigTests

    <Fact>
    Public Sub WithoutAnIniEachSettingHasItsDefault()
        Using t As New TestHost()
            ' Removing the INI the TestHost wrote leaves ReadConfig nothing to read, so every
            ' setting must fall back to its built-in default.
            File.Delete(TestHost.IniFile)
            Dim C As WordConnect.Config = New WordConnect.ActManager(t.Host.App).Config

            C.ReadConfig()

            ' Folding the flags with And/Or lets one assert check four of them.
            Assert.True(C.ShowTemplateDialog And C.WithHistory And C.Attached And C.WithInquiry)
            Assert.False(C.AlwaysVisible Or C.UseXOR Or C.Log Or C.SaveAsDocX Or C.KeyStart Or C.PreStartWord)
            Assert.Equal(0, C.OptContacts)
            Assert.Equal(0, C.TXTMode)
            Assert.Equal(5, C.PreStartWordWait)
            Assert.Equal("", C.StandardTemplatePath)
            Assert.Equal("Yes", C.TrueLabel)
            Assert.Equal("No", C.FalseLabel)
        End Using
    End Sub

    <Fact>
    Public Sub AValueInTheIniWinsWhateverTheCaseOfSectionAndKey()
        ' The section and key are in another case and written with spaces; the profile lookup
        ' ignores both, so these values win. Attached=0 lies under [Other], so Attached keeps its
        ' default True.
        Using t As New TestHost("[config]" & vbCrLf & "withhistory = 0" & vbCrLf & "TXTMODE=4" & vbCrLf & "True=Wahr" & vbCrLf & "[Other]" & vbCrLf & "Attached=0" & vbCrLf)
            Dim C As WordConnect.Config = New WordConnect.ActManager(t.Host.App).Config

            C.ReadConfig()

            Assert.False(C.WithHistory)
            Assert.Equal(4, C.TXTMode)
            Assert.Equal("Wahr", C.TrueLabel)
            Assert.True(C.Attached)
        End Using
    End Sub

    <Fact>
    Public Sub WrittenOptionsAreReadBackAndTheOtherSettingsKept()
        Using t As New TestHost()
            Dim C As WordConnect.Config = New WordConnect.ActManager(t.Host.App).Config
            C.ReadConfig()
            C.OptContacts = 2
            C.WithHistory = False
            C.Attached = False
            C.WithInquiry = False

            C.WriteConfig()
            ' A fresh manager's Config knows only the file, so these values prove that WriteConfig
            ' reached the INI.
            Dim Again As WordConnect.Config = New WordConnect.ActManager(t.Host.App).Config
            Again.ReadConfig()

            Assert.Equal(2, Again.OptContacts)
            Assert.False(Again.WithHistory Or Again.Attached Or Again.WithInquiry)
            ' ShowTemplateDialog was never set here, yet it reads back False against its default
            ' True, so WriteConfig kept the value from the TestHost's INI.
            Assert.False(Again.ShowTemplateDialog)
        End Using
    End Sub

    <Theory>
    <InlineData("C:\Program Files\Word.exe")>
    <InlineData("""C:\Program Files\Word.exe""")>
    Public Sub ThePreStartPathIsQuotedOnce(ByVal Configured As String)
        Using t As New TestHost(TestHost.NoPicker & "PreStartWordPath=" & Configured & vbCrLf)
            Dim AM As New WordConnect.ActManager(t.Host.App)
            AM.Config.ReadConfig()

            ' A bare path and a quoted path both come back wrapped in exactly one pair of quotes.
            Assert.Equal("""C:\Program Files\Word.exe""", AM.GetWinWordPath())
        End Using
    End Sub

    <Theory>
    <InlineData("1")>
    <InlineData("0")>
    Public Sub PasswordsAreStoredEncryptedPerDatabaseUserAndReadBack(ByVal NewCrypt As String)
        Using t As New TestHost(TestHost.NoPicker & "NewCrypt=" & NewCrypt & vbCrLf)
            Dim C As WordConnect.Config = New WordConnect.ActManager(t.Host.App).Config
            C.ReadConfig()

            C.WriteUserPassword("Hans Müller", "geheim")
            C.WriteUserPassword("Bob", "secret")
            ' Writing an existing user again replaces its password in place: there is no third
            ' entry and no plain-text password. An unknown user reads "".
            C.WriteUserPassword("Hans Müller", "anders")

            Dim Ini As String = File.ReadAllText(TestHost.IniFile)
            Assert.Contains("Username1=Sample\Hans Müller", Ini)
            Assert.Contains("Username2=Sample\Bob", Ini)
            Assert.DoesNotContain("Username3", Ini)
            Assert.DoesNotContain("anders", Ini)
            Dim Again As WordConnect.Config = New WordConnect.ActManager(t.Host.App).Config
            Again.ReadConfig()
            Assert.Equal("anders", Again.ReadUserPassword("Hans Müller"))
            Assert.Equal("secret", Again.ReadUserPassword("Bob"))
            Assert.Equal("", Again.ReadUserPassword("Nobody"))
        End Using
    End Sub

End Class
