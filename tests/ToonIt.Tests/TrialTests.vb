''' <summary>The start, the trial check and the trial window's buttons.</summary>
Public Class TrialTests

    <Fact>
    Public Sub FirstStartWritesTheDateAndTryItLeadsThroughTheTipToTheTrialMainWindow()
        Run(Sub()
                ' TrialWithOwnKey gives the form a registry subkey of its own. Each test therefore
                ' starts with no stored dates, and Run deletes the key afterwards.
                Dim trial = TrialWithOwnKey()
                trial.Show()
                Assert.Equal("You have 15 days remaining in your free trial period.", trial.TrialText.Text)
                ' The first start stores the day under UserSettings and the year under GUID, both
                ' encrypted. The form's own Decrypt gives back today's values.
                Assert.Equal(Date.Now.Day.ToString(), trial.Decrypt(CStr(StoredValue(trial, "UserSettings"))))
                Assert.Equal(Date.Now.Year.ToString(), trial.Decrypt(CStr(StoredValue(trial, "GUID"))))

                ' Try it disposes the trial form. With default settings it shows the tip before
                ' the main window.
                Click(trial.unregbutton)
                Assert.True(trial.IsDisposed)
                Assert.True(Forms.Tip.Visible)
                Click(Forms.Tip.btnOK)
                Dim main = Forms.Form1
                Assert.True(main.Visible)
                Assert.Equal("ToonIt Media Software -- Trial Version", main.Text)
                Assert.True(main.Label7.Visible)
                ' Save in the trial build only shows a message box, which Messages closes and
                ' returns.
                Assert.Equal({"This is a demo version"}, Messages(Sub() Click(main.SavToolStripMenuItem)))
            End Sub)
    End Sub

    <Fact>
    Public Sub TryItGoesStraightToTheMainWindowWhenTheTipIsTurnedOff()
        Run(Sub()
                ' Tip is the flag the tip's "no tip" box stores. Once it is set, Try it skips the
                ' tip.
                ToonIt.My.MySettings.Default.Tip = True
                Dim trial = TrialWithOwnKey()
                trial.Show()
                Click(trial.unregbutton)
                Assert.True(Forms.Form1.Visible)
                Assert.False(Forms.Tip.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub DaysUsedShortenTheRemainingBar()
        Run(Sub()
                Dim trial = TrialWithOwnKey()
                ' Five days used leaves 15 - 5 = 10 days. The used bar is then 208 wide at left
                ' 424, against a 416-wide period display.
                StoreFirstRun(trial, Date.Today.AddDays(-5))
                trial.Show()
                Assert.Equal("You have 10 days remaining in your free trial period.", trial.TrialText.Text)
                Assert.Equal(416, trial.TrialPeriodDisplay.Width)
                Assert.Equal(208, trial.UsedTrialBar.Width)
                Assert.Equal(424, trial.UsedTrialBar.Left)
                Assert.True(trial.unregbutton.Enabled)
                Assert.True(trial.InTrial)
            End Sub)
    End Sub

    <Fact>
    Public Sub PastTheTrialPeriodTryItIsLockedAndTheLockIsStored()
        Run(Sub()
                Dim trial = TrialWithOwnKey()
                ' On day 16 the trial is expired, Try it is disabled and Enable is stored as "1".
                StoreFirstRun(trial, Date.Today.AddDays(-16))
                trial.Show()
                Assert.Equal("Your trial has expired!", trial.TrialText.Text)
                Assert.False(trial.unregbutton.Enabled)
                Assert.False(trial.InTrial)
                Assert.Equal("1", StoredValue(trial, "Enable"))
            End Sub)
    End Sub

    <Fact>
    Public Sub OnTheLastDayTryItIsDisabledButNoLockIsStored()
        Run(Sub()
                Dim trial = TrialWithOwnKey()
                ' On day 15 the text and the button match day 16. The only difference is that no
                ' Enable value is written.
                StoreFirstRun(trial, Date.Today.AddDays(-15))
                trial.Show()
                Assert.Equal("Your trial has expired!", trial.TrialText.Text)
                Assert.False(trial.unregbutton.Enabled)
                Assert.Null(StoredValue(trial, "Enable"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AClockSetBackLocksTheTrialAndTheNextStartSaysSo()
        Run(Sub()
                Dim trial = TrialWithOwnKey()
                Dim key As String = trial.RegSubKeyName
                ' A first run three days in the future means the clock went back. The first show
                ' stays silent but still stores the lock.
                StoreFirstRun(trial, Date.Today.AddDays(3))
                Assert.Empty(Messages(Sub() trial.Show()))
                Assert.Equal("1", StoredValue(trial, "Enable"))
                Click(trial.exitbutton)
                Assert.True(trial.IsDisposed)

                ' After the dispose, Forms.Trial is a new instance. Giving it the same key acts as
                ' the next start, which now reports the lock.
                Dim nextStart = Forms.Trial
                nextStart.RegSubKeyName = key
                Assert.Equal({"The system clock has been manually changed, and the application has been locked out to prevent unauthorized access!"},
                             Messages(Sub() nextStart.Show()))
                Assert.False(nextStart.unregbutton.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheAboutPictureOpensTheAboutBox()
        Run(Sub()
                Dim trial = TrialWithOwnKey()
                trial.Show()
                Dim title As String = Nothing
                ' The About box is modal, so the timer reads its title and presses OK while Click
                ' waits.
                Answering("About", Sub(about)
                                       title = DirectCast(about, ToonIt.About).lblTitle.Text
                                       Click(DirectCast(about, ToonIt.About).btnOK)
                                   End Sub, Sub() Click(trial.About))
                Assert.Equal("ToonIt", title)
                Assert.True(trial.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub EncryptionGivesTheSameHexForTheSameTextAndFailsWithTheWrongKey()
        Dim key As New ToonIt.Encryption.Data("YOUR-ENCRYPTION-KEY")
        Dim rij As New ToonIt.Encryption.Symmetric(ToonIt.Encryption.Symmetric.Provider.Rijndael, True)
        ' Two separate Symmetric instances give the same hex for the same text and key. For "16"
        ' that hex is 32 uppercase digits.
        Dim hex As String = rij.Encrypt(New ToonIt.Encryption.Data("16"), key).ToHex()
        Assert.Equal(hex, New ToonIt.Encryption.Symmetric(ToonIt.Encryption.Symmetric.Provider.Rijndael, True).Encrypt(New ToonIt.Encryption.Data("16"), key).ToHex())
        Assert.Matches("^[0-9A-F]{32}$", hex)

        Dim stored As New ToonIt.Encryption.Data()
        ' Setting Hex rebuilds the stored bytes. A different key makes Decrypt throw instead of
        ' returning text.
        stored.Hex = hex
        Assert.Equal("16", rij.Decrypt(stored, key).ToString())
        Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Sub() rij.Decrypt(stored, New ToonIt.Encryption.Data("ANOTHER-KEY")))
    End Sub
End Class
