Imports System.IO

''' <summary>The main window: a video and its preview, the filters, .efx files, export, the menus.</summary>
Public Class MainWindowTests
    ''' <summary>
    ''' Shared ReadOnly fields are set in the order written, so MakeFolder has made the video and
    ''' laid the Profiles folder before Video is computed. Profiles is the same path that MakeFolder
    ''' fills.
    ''' </summary>
    Private Shared ReadOnly Folder As String = MakeFolder()
    Private Shared ReadOnly Video As String = Path.Combine(Folder, "clip.avi")
    Private Shared ReadOnly Profiles As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ToonIt", "Profiles")

    ''' <summary>
    ''' A 2-second video with sound, and the Profiles folder laid from what the program ships, as the
    ''' README's start command does (in the tests' own HOME).
    ''' </summary>
    Private Shared Function MakeFolder() As String
        ' Format "N" gives 32 hex digits with no dashes, so each load of this class gets a new
        ' folder and runs never see each other's files.
        Dim made As String = Path.Combine(Path.GetTempPath(), "ToonItTests" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(made)
        ' Two lavfi inputs, a 160x120 test pattern at 10 frames a second and a sine tone, both 2
        ' seconds long, go into one AVI. That gives the single video clip and single audio clip
        ' the opening test counts. WaitForExit makes sure the file is complete before any test
        ' opens it.
        Process.Start(New ProcessStartInfo("ffmpeg", "-v error -f lavfi -i testsrc=size=160x120:rate=10:duration=2 -f lavfi -i sine=duration=2 " & Path.Combine(made, "clip.avi")) With {.UseShellExecute = False}).WaitForExit()
        Dim laid As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ToonIt", "Profiles")
        Directory.CreateDirectory(laid)
        ' Every .prx beside the test assembly is copied with overwrite set, so a second run over
        ' an existing folder doesn't throw. TheExportDialogOpensWithoutAProfilesFolder moves this
        ' folder aside and back.
        For Each prx As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Profiles"), "*.prx")
            File.Copy(prx, Path.Combine(laid, Path.GetFileName(prx)), True)
        Next
        Return made
    End Function

    Private Shared Function OpenVideo(ByVal file As String) As ToonIt.Form1
        ' Passing Nothing as the file is how CancellingTheOpenLeavesTheTimelineAsItWas stands for
        ' a dismissed dialog.
        Dim main = Forms.Form1
        main.Show()
        ChooseFile(main.OpenFileDialog1, file, Sub() Click(main.OpenToolStripMenuItem1))
        Return main
    End Function

    Private Shared Function Timeline(ByVal main As ToonIt.Form1, ByVal part As String) As IList
        ' Reads a private field of the stub control, such as videoClips, audioClips or effects, by
        ' reflection. It casts to the non-generic IList because the element types are private and
        ' can't be named here. A misspelt name makes GetField return Nothing, so GetValue then
        ' throws NullReferenceException.
        Return DirectCast(GetType(AxVIDEOEDITLib.AxVideoEdit).GetField(part, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main.AxVideoEdit1), IList)
    End Function

    ''' <summary>The filter index and three settings that the preview's cartoon effect was given.</summary>
    Private Shared Function CartoonParams(ByVal main As ToonIt.Form1) As String()
        ' Index 1 relies on the cartoon effect being the second of the two effects recorded when a
        ' video opens. Params is a public field of a private class, so it has to be read by
        ' reflection. It holds the four strings given to AddEffect.
        Dim cartoon = Timeline(main, "effects")(1)
        Return DirectCast(cartoon.GetType().GetField("Params").GetValue(cartoon), String())
    End Function

    Private Shared Function Settings(ByVal main As ToonIt.Form1) As Integer()
        ' The order, slider 1 and then sliders 4, 5 and 6, is the order of every expected array,
        ' for example {8, 1, 100, 1} for preset 5.
        Return {main.HScrollBar1.Value, main.HScrollBar4.Value, main.HScrollBar5.Value, main.HScrollBar6.Value}
    End Function

    <Fact>
    Public Sub OpeningAVideoReadsItsDurationAndBuildsThePreview()
        Run(Sub()
                Dim main = OpenVideo(Video)
                ' GetTotalDuration sums EndTime minus StartTime over the video clips. The 2-second
                ' clip should land near 2 however ffprobe rounds it.
                Assert.InRange(main.AxVideoEdit1.GetTotalDuration(), 1.9, 2.1)
                Assert.Equal(1, Timeline(main, "videoClips").Count)
                Assert.Equal(1, Timeline(main, "audioClips").Count)
                Assert.Equal(2, Timeline(main, "effects").Count)
                Assert.NotNull(main.AxVideoEdit1.BackgroundImage)
            End Sub)
    End Sub

    <Fact>
    Public Sub AFileThatCantBeReadCountsAsOneSecond()
        Run(Sub()
                Dim notAVideo As String = Path.Combine(Folder, "notes.txt")
                File.WriteAllText(notAVideo, "not a video")
                ' ffprobe gives no number for a text file, so GetFileDuration returns 0. Expecting
                ' 1.0 here means the one-second clip length comes from the caller, not from the
                ' control.
                Assert.Equal(1.0, OpenVideo(notAVideo).AxVideoEdit1.GetTotalDuration())
            End Sub)
    End Sub

    <Fact>
    Public Sub CancellingTheOpenLeavesTheTimelineAsItWas()
        Run(Sub()
                Dim main = OpenVideo(Nothing)
                ' With no video open, Start shows exactly this one message and the timeline stays
                ' empty.
                Assert.Equal({"Timeline empty, cannot processed"}, Messages(Sub() Click(main.btnstart)))
                Assert.Equal(0.0, main.AxVideoEdit1.GetTotalDuration())

                OpenVideo(Video)
                OpenVideo(Nothing)
                ' Selecting a preset with a video open shows no message, and the duration below is
                ' still about 2. Together they show that the cancelled second open left the clips
                ' alone, instead of running InitControl, which clears them.
                Assert.Empty(Messages(Sub() main.cboFilter.SelectedIndex = 5))
                Assert.InRange(main.AxVideoEdit1.GetTotalDuration(), 1.9, 2.1)
            End Sub)
    End Sub

    <Fact>
    Public Sub EachFilterPresetSetsTheSettingsAndRepreviewsOnceAVideoIsOpen()
        Run(Sub()
                Dim main = Forms.Form1
                main.Show()
                ' {255, 2, 2, 2} is the state before any preset. Preset 0 then gives {255, 0, 0,
                ' 0}. With no clip, BackgroundImage stays Nothing, because Preview returns at once
                ' on an empty timeline.
                Assert.Equal({255, 2, 2, 2}, Settings(main))
                main.cboFilter.SelectedIndex = 5
                Assert.Equal({8, 1, 100, 1}, Settings(main))
                Assert.Equal("100", main.TextBox5.Text)
                main.cboFilter.SelectedIndex = 0
                Assert.Equal({255, 0, 0, 0}, Settings(main))
                Assert.Null(main.AxVideoEdit1.BackgroundImage)

                OpenVideo(Video)
                main.cboFilter.SelectedIndex = 32
                ' Once a video is open, preset 32 also reaches the preview. The cartoon parameters
                ' are the filter index followed by sliders 4 to 6 as text, so slider 1's 12 is not
                ' among them.
                Assert.Equal({12, 16, 2, 3}, Settings(main))
                Assert.Equal({"32", "16", "2", "3"}, CartoonParams(main))
            End Sub)
    End Sub

    <Fact>
    Public Sub SlidersAndTextBoxesStayInStepWithinTheirBounds()
        Run(Sub()
                Dim main = Forms.Form1
                main.Show()
                ' Text that is not a number becomes "0", and 300 is cut to slider 1's top of 255.
                ' Both the text box and the slider end up with the cut value.
                main.txtHS1Value.Text = "abc"
                Assert.Equal("0", main.txtHS1Value.Text)
                Assert.Equal(0, main.HScrollBar1.Value)
                main.txtHS1Value.Text = "300"
                Assert.Equal("255", main.txtHS1Value.Text)
                Assert.Equal(255, main.HScrollBar1.Value)
                main.TextBox4.Text = "150"
                ' "150" is cut to 100, so slider 4's top is 100.
                Assert.Equal(100, main.HScrollBar4.Value)
                main.TextBox6.Text = "x"
                Assert.Equal(0, main.HScrollBar6.Value)
                ' Setting the slider writes its value back into TextBox5, so the pairing works in
                ' both directions.
                main.HScrollBar5.Value = 40
                Assert.Equal("40", main.TextBox5.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub AnEffectFileKeepsItsValuesThroughTheFilterChangeItsLoadMakes()
        Run(Sub()
                Dim main = Forms.Form1
                main.Show()
                main.cboFilter.SelectedIndex = 32
                main.TextBox4.Text = "77"
                Dim efx As String = Path.Combine(Folder, Guid.NewGuid().ToString("N") & ".efx")
                ChooseFile(main.SaveFileDialog2, efx, Sub() Click(main.SaveToolStripMenuItem))
                ' The .efx holds five lines: sliders 1, 4, 5 and 6, then the filter index. The 77
                ' typed over preset 32's 16 shows that the file stores the current values, not the
                ' preset.
                Assert.Equal({"12", "77", "2", "3", "32"}, File.ReadAllLines(efx))

                ' Choosing filter 0 first makes the load change the filter back to 32. Preset 32
                ' alone would put 16 in slider 4, so reading 77 shows the file's values survive
                ' that change.
                main.cboFilter.SelectedIndex = 0
                ChooseFile(main.OpenFileDialog2, efx, Sub() Click(main.OpenToolStripMenuItem))
                Assert.Equal(32, main.cboFilter.SelectedIndex)
                Assert.Equal({12, 77, 2, 3}, Settings(main))

                ' The same file again, its filter already chosen: the preview takes its values,
                ' and the next filter change loads that filter's preset.
                main.TextBox4.Text = "50"
                OpenVideo(Video)
                ChooseFile(main.OpenFileDialog2, efx, Sub() Click(main.OpenToolStripMenuItem))
                Assert.Equal({"32", "77", "2", "3"}, CartoonParams(main))
                main.cboFilter.SelectedIndex = 5
                Assert.Equal({8, 1, 100, 1}, Settings(main))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheFullVersionExportsAWmvWhichCancelStops()
        Run(Sub()
                ' The export path is only reached in the full version.
                Forms.Trial.FullVersion = True
                Dim main = OpenVideo(Video)
                Dim wmv As String = Path.Combine(Folder, Guid.NewGuid().ToString("N") & ".wmv")
                ChooseFile(main.SaveFileDialog1, wmv, Sub() Click(main.SavToolStripMenuItem))
                Dim save = Forms.Save
                Assert.True(save.Visible)
                ' The control may report a position past the bar's first maximum of 100.
                DirectCast(GetType(AxVIDEOEDITLib.AxVideoEdit).GetField("ProcessingEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(save.AxVideoEdit1), AxVIDEOEDITLib._DVideoEditEvents_ProcessingEventHandler).Invoke(save.AxVideoEdit1, New AxVIDEOEDITLib._DVideoEditEvents_ProcessingEvent(150, 300))
                Assert.Equal({150, 300}, {save.ProgressBar1.Value, save.ProgressBar1.Maximum})
                ' Under Mono the listed name keeps the path's last separator: "/ToonIt".
                Assert.Contains(save.cboWMVProfiles.Items.Cast(Of String)(), Function(name) name.EndsWith("ToonIt"))
                save.optoutputwmv9.Checked = True
                ' The WMV 9 option turns off the codec list and turns on the profile list. WMV 8
                ' does the reverse.
                Assert.Equal({False, True}, {save.codecList.Enabled, save.cboWMVProfiles.Enabled})
                save.optoutputwmv8.Checked = True
                Assert.Equal({True, False}, {save.codecList.Enabled, save.cboWMVProfiles.Enabled})

                Click(save.btnOK)
                Click(save.btnCancel)
                ' After OK and then Cancel, the window must still be open when WaitFor's 2 seconds
                ' run out, and the bar is back at 0.
                Assert.False(WaitFor(Function() save.IsDisposed, 2))
                Assert.Equal(0, save.ProgressBar1.Value)

                save.optoutputwmv9.Checked = True
                Click(save.btnOK)
                ' With WMV 9, OK runs to the end. The window must close within 60 seconds with the
                ' bar full. The written file's length is then checked through ffprobe.
                Assert.True(WaitFor(Function() save.IsDisposed, 60))
                Assert.Equal(save.ProgressBar1.Maximum, save.ProgressBar1.Value)
                Assert.InRange(main.AxVideoEdit1.GetFileDuration(wmv), 1.9, 2.3)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheExportDialogOpensWithoutAProfilesFolder()
        Run(Sub()
                Forms.Trial.FullVersion = True
                Dim main = OpenVideo(Video)
                Dim aside As String = Profiles & "-aside"
                Directory.Move(Profiles, aside)
                ' The Finally puts the folder back even when an assertion fails, because the other
                ' tests use the same shared Profiles path.
                Try
                    ChooseFile(main.SaveFileDialog1, Path.Combine(Folder, "unused.wmv"), Sub() Click(main.SavToolStripMenuItem))
                    Dim save = Forms.Save
                    Assert.True(save.Visible)
                    Assert.Empty(save.cboWMVProfiles.Items)
                    Assert.Equal(0, save.codecList.SelectedIndex)
                Finally
                    Directory.Move(aside, Profiles)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub TheProfileEditorMenuStartsTheEditorInTheProfilesFolder()
        Run(Sub()
                Dim started As String = Path.Combine(Folder, "editor-started")
                ' The script is named WMProEdt.exe but runs as a shell script once chmod marks it
                ' executable. It only creates the marker file, so WaitFor sees that the menu
                ' started the file in Profiles. It polls for up to 10 seconds because the start is
                ' not awaited.
                File.WriteAllText(Path.Combine(Profiles, "WMProEdt.exe"), "#!/bin/sh" & vbLf & "touch " & started & vbLf)
                Process.Start("chmod", "+x " & Path.Combine(Profiles, "WMProEdt.exe")).WaitForExit()
                Forms.Form1.Show()
                Click(Forms.Form1.ProfileEditorToolStripMenuItem1)
                Assert.True(WaitFor(Function() File.Exists(started), 10))
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutAndLicenseOpenFromTheMenuAndCloseWithOk()
        Run(Sub()
                Dim main = Forms.Form1
                main.Show()
                Click(main.AboutToolStripMenuItem)
                Dim about = Forms.About
                Assert.True(about.Visible)
                ' The label shows My.Application.Info.Title, read when About loads.
                Assert.Equal("ToonIt", about.lblTitle.Text)
                Click(about.btnOK)
                ' OK calls Close on a window shown without ShowDialog, and that disposes it.
                Assert.True(about.IsDisposed)

                Click(main.LicenseToolStripMenuItem)
                Dim license = Forms.License
                Assert.Contains("15 days", license.txtLicense.Text)
                Assert.True(license.txtLicense.ReadOnly)
                Click(license.btnOK)
                Assert.True(license.IsDisposed)
            End Sub)
    End Sub
End Class
