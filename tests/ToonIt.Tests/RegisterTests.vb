''' <summary>Unlock ToonIt and the full version behind the check.</summary>
Public Class RegisterTests

    ''' <summary>Opens Unlock ToonIt from the trial, tries each registration, then cancels.</summary>
    Private Function TryToRegister(ByVal trial As ToonIt.Trial, ByVal ParamArray registrations()() As String) As List(Of String)
        ' Each attempt adds the messages its OK produced. stayedOpen turns False if any refused
        ' attempt closes the window.
        Dim shown As New List(Of String)
        Dim stayedOpen As Boolean = True
        ' Answering is given the form's name, the steps to run on that form, and, as the last
        ' argument, the click on the trial's unlock button that opens it.
        Answering("register", Sub(form)
                                  Dim reg = DirectCast(form, ToonIt.register)
                                  For Each registration In registrations
                                      reg.txtName.Text = registration(0)
                                      reg.txtSerial.Text = registration(1)
                                      shown.AddRange(Messages(Sub() Click(reg.btnOK)))
                                      stayedOpen = stayedOpen AndAlso reg.Visible
                                  Next
                                  Click(reg.btnCancel)
                              End Sub, Sub() Click(trial.unlockbutton))
        Assert.True(stayedOpen)
        Return shown
    End Function

    <Fact>
    Public Sub AWrongSerialOrAnEmptyNameIsRefusedAndCancelBringsTheTrialBack()
        Run(Sub()
                Dim trial = TrialWithOwnKey()
                trial.Show()
                ' The first serial carries dashes, which register strips before comparing. It
                ' still doesn't match the encrypted name. The second attempt fails on the empty
                ' name. Each gives one message and nothing is written to the registry.
                Dim shown = TryToRegister(trial, {"Test User", "0123-4567-89AB-CDEF"}, {"", "0123-4567-89AB-CDEF"})
                Assert.Equal(2, shown.Count)
                Assert.All(shown, Sub(message) Assert.Contains("not valid", message))
                Assert.Null(StoredValue(trial, "USERID"))
                Assert.Null(StoredValue(trial, "LOCALPATH"))
                Assert.Null(StoredValue(trial, "CompID"))
                ' Cancel closes register without a registration, and its FormClosed handler shows
                ' the trial again.
                Assert.True(trial.Visible)
                Assert.True(trial.InTrial)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheRegisterMenuOpensANewTrialWindowFromWhichUnlockWorksTheSame()
        Run(Sub()
                Dim first = TrialWithOwnKey()
                first.Show()
                Click(first.unregbutton)
                Click(Forms.Tip.btnOK)
                Dim main = Forms.Form1
                Dim second = TrialWithOwnKey()
                Click(main.RegisterToolStripMenuItem)
                ' The Register menu is expected to show a trial window other than the one closed
                ' through the Tip.
                Assert.NotSame(first, second)
                Assert.True(second.Visible)
                ' One wrong serial, one message, and the window stays open. The window is visible
                ' again after the cancel.
                Assert.Single(TryToRegister(second, {"Test User", "0123456789ABCDEF"}))
                Assert.True(second.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheFullVersionHasItsTitleNoRegisterMenuAndNoWarning()
        Run(Sub()
                ' FullVersion is set before Form1 is shown, and the title, the disabled Register
                ' menu and the hidden warning are all read afterwards.
                Forms.Trial.FullVersion = True
                Dim main = Forms.Form1
                main.Show()
                Assert.Equal("ToonIt Media Software -- Full Version", main.Text)
                Assert.False(main.RegisterToolStripMenuItem.Enabled)
                Assert.False(main.Label7.Visible)
            End Sub)
    End Sub
End Class
