''' <summary>The tip of the day.</summary>
Public Class TipTests

    ''' <summary>
    ''' Each Next click moves the counter and the text on, and OK with the "no tip" box ticked saves
    ''' the counter and the Tip flag for the next start.
    ''' </summary>
    <Fact>
    Public Sub OkAndNextCycleTheSixTipsAndTheCounterAndCheckboxLastToTheNextStart()
        Run(Sub()
                Dim tip = Forms.Tip
                tip.Show()
                Dim counts As New List(Of String) From {tip.txtCount.Text}
                Dim tips As New HashSet(Of String) From {tip.TextBox1.Text}
                ' The first tip reads 1. Six clicks give 2 through 6, and the sixth click wraps
                ' back to 1. Six distinct texts show that there are six tips in the cycle.
                For i As Integer = 1 To 6
                    Click(tip.btnNext)
                    counts.Add(tip.txtCount.Text)
                    tips.Add(tip.TextBox1.Text)
                Next
                Assert.Equal({"1", "2", "3", "4", "5", "6", "1"}, counts)
                Assert.Equal(6, tips.Count)

                tip.ckbNoTip.Checked = True
                Click(tip.btnOK)
                Assert.True(Forms.Form1.Visible)
                ToonIt.My.MySettings.Default.Save()
                ' A fresh MySettings reads back only what Save wrote, as the next program start
                ' would.
                Dim nextStart As New ToonIt.My.MySettings()
                Assert.Equal(1, nextStart.cnt)
                Assert.True(nextStart.Tip)

                ' The next showing begins one past the saved counter, so a saved 1 shows 2.
                Forms.Tip.Show()
                Assert.Equal("2", Forms.Tip.txtCount.Text)
            End Sub)
    End Sub
End Class
