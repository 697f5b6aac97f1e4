Imports WordConnect

''' <summary>
''' The separate logon CreateHistory makes when Config.TakeNormalFramework is off (nothing in the
''' program turns it off; a caller does, here through the plug-in's ActManager). The user's password
''' is changed to "geheim" in the database, so the stored one matters.
''' </summary>
Public Class LogonTests

    Private Const HistoryRun As String = TestHost.NoPicker & "WithHistory=1" & vbCrLf & "WithInquiry=0" & vbCrLf & "Attached=0" & vbCrLf & "OptContacts=0" & vbCrLf

    Private Shared Function SeparateLogon(ByVal t As TestHost) As Config
        Dim Store = t.Host.App.ActFramework.Store
        Store.GetType().GetProperty("Password").SetValue(Store, "geheim")
        Dim C As Config = CType(PrivateField(t.Plugin, "AM"), ActManager).Config
        C.TakeNormalFramework = False
        Return C
    End Function

    ''' <summary>Starts the run on the sample letter for the current contact, Hans Müller, answers
    ''' the password prompts, and returns his histories afterwards.</summary>
    Private Shared Function Run(ByVal t As TestHost, ByVal ParamArray Passwords() As String) As Act.Framework.Histories.History()
        t.WhenShown(Of formMain)(
            Sub(f)
                f.txtTemplate.Text = Path.Combine(t.Templates, "Brief.adt")
                f.cmdStart.PerformClick()
            End Sub)
        For Each Password As String In Passwords
            t.WhenInput(Password)
        Next
        t.ClickWordConnect()
        Return t.Host.App.ActFramework.Histories.GetHistories(t.Contact("Hans Müller"))
    End Function

    <Fact>
    Public Sub HistoriesAreWrittenThroughALogonWithTheStoredPassword()
        Using t As New TestHost(HistoryRun)
            SeparateLogon(t).WriteUserPassword("Hans Müller", "geheim")

            Dim Histories = Run(t)

            Assert.Equal("Unser Angebot", Histories.Single().Regarding)
            ' That logon was logged off, not the host's.
            Assert.True(t.Host.App.ActFramework.IsLoggedOn)
        End Using
    End Sub

    <Fact>
    Public Sub AFailedLogonAsksForThePasswordUntilOneWorksAndStoresIt()
        Using t As New TestHost(HistoryRun)
            Dim C As Config = SeparateLogon(t)

            Dim Histories = Run(t, "falsch", "geheim")

            Assert.Single(Histories)
            Assert.Equal("geheim", C.ReadUserPassword("Hans Müller"))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyOrCancelledPasswordEndsTheTriesWithoutEntries()
        Using t As New TestHost(HistoryRun)
            SeparateLogon(t)

            Assert.Empty(Run(t, "falsch", ""))
        End Using
    End Sub

End Class
