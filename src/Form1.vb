' Loads a video into the AxVideoEdit1 control and previews two effects applied across the whole
' clip. The first effect is a Posterize filter whose level comes from HScrollBar1. The second
' takes its preset index from cboFilter and three parameters from HScrollBar4 to HScrollBar6. Each
' scroll bar and its text box mirror each other in both directions, with typed values clamped.
' Picking a preset overwrites all four values and, once a video is open, rebuilds the preview. The
' four values and the preset index can be saved to and restored from five-line .efx text files,
' with the openEFX flag keeping a load from being replaced by preset values.
Option Strict On
Public Class Form1
    ''' <summary>
    ''' Duration reported by GetFileDuration for the opened video, used as the end point of every
    ''' clip and effect. It is 0 before any open, and a cancelled open keeps the video opened before.
    ''' </summary>
    Private iDur As Double
    ''' <summary>
    ''' The documents folder is the base path for the profile tools and for the default folder of
    ''' the .efx open and save dialogs.
    ''' </summary>
    Private dir As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' Becomes True after the first successful video open and stays True afterwards. While it is
    ''' True, every preset change rebuilds the preview through Effect.
    ''' </summary>
    Private _file As Boolean
    ''' <summary>
    ''' Set just before a loaded .efx file selects its preset. The next run of the selection handler
    ''' clears it and skips the preset table, so the values read from the file are kept.
    ''' </summary>
    Private openEFX As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Assigned at load, before any clip or effect call reaches the control.
        AxVideoEdit1.LicenseKey = "YOUR-VIDEOEDIT-LICENSE-KEY"

        ' Copies the designer values of the scroll bars into their text boxes so both sides agree
        ' before any handler runs.
        txtHS1Value.Text = CStr(HScrollBar1.Value)
        TextBox4.Text = CStr(HScrollBar4.Value)
        TextBox5.Text = CStr(HScrollBar5.Value)
        TextBox6.Text = CStr(HScrollBar6.Value)

        ' Changing the index raises the selection handler, which applies preset 0. Because _file
        ' is still False, no preview is built.
        cboFilter.SelectedIndex = 0

        ' The title chosen here is compared again when saving a video. That title text therefore
        ' acts as the full-version flag, and the two strings must stay identical.
        If Trial.FullVersion = True Then
            Me.Text = "ToonIt Media Software -- Full Version"
            RegisterToolStripMenuItem.Enabled = False
            Label7.Visible = False
        Else
            Me.Text = "ToonIt Media Software -- Trial Version"
        End If

        ' Applies preset 29, so the form opens with 255, 2, 2, 2 in the four controls.
        cboFilter.SelectedIndex = 29 'set the effect to a default

        _file = False

    End Sub


    ''' <summary>
    ''' Rebuilds the preview from scratch: the control is initialised, the chosen file is added as
    ''' video and audio from 0 to iDur, and then both effects are layered over that same span. It
    ''' reads the scroll bars rather than the text boxes, which is safe because the text handlers
    ''' always push their clamped value into the bars.
    ''' </summary>
    Private Sub Effect()
        AxVideoEdit1.InitControl()

        ' With no file chosen, nothing is added to the timeline. The duration check below then
        ' reports the empty timeline instead of adding effects.
        If OpenFileDialog1.FileName <> "" Then
            AxVideoEdit1.AddVideo(OpenFileDialog1.FileName, 0.0, iDur, 0)
            AxVideoEdit1.AddAudio(OpenFileDialog1.FileName, 0.0, iDur)
        End If

        If AxVideoEdit1.GetTotalDuration() = 0.0 Then
            MsgBox("Timeline empty, cannot processed")
        Else
            ' The Posterize level is the only parameter that varies. The other two parameters are
            ' passed as "0".
            AxVideoEdit1.AddEffect(VIDEOEDITLib.MYEFFECT.MYEFFECT_FILTER, 0, iDur, "Posterize", HScrollBar1.Value.ToString(), "0", "0")
            ' The preset index is passed as the effect name. For example, preset 5 sends "5", "1",
            ' "100", "1".
            AxVideoEdit1.AddEffect(VIDEOEDITLib.MYEFFECT.MYEFFECT_KB, 0, iDur, cboFilter.SelectedIndex.ToString(), HScrollBar4.Value.ToString(), HScrollBar5.Value.ToString(), HScrollBar6.Value.ToString())
            AxVideoEdit1.Preview()
        End If

    End Sub

    Private Sub btnstart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnstart.Click
        Effect()
    End Sub

    ''' <summary>
    ''' Dragging raises Scroll, and the ValueChanged handlers below also cover values set in code,
    ''' such as by presets or typed text.
    ''' </summary>
    Private Sub HScrollBar4_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar4.Scroll
        TextBox4.Text = CStr(HScrollBar4.Value)
    End Sub
    Private Sub HScrollBar5_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar5.Scroll
        TextBox5.Text = CStr(HScrollBar5.Value)
    End Sub
    Private Sub HScrollBar6_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar6.Scroll
        TextBox6.Text = CStr(HScrollBar6.Value)
    End Sub
    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        txtHS1Value.Text = CStr(HScrollBar1.Value)
    End Sub

    Private Sub ProfileEditorToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileEditorToolStripMenuItem1.Click
        ' Launches a tool from the Profiles folder under the documents folder. The process start
        ' throws if that file is not there.
        System.Diagnostics.Process.Start(dir & "\ToonIt\Profiles\WMProEdt.exe")
    End Sub

    Private Sub ProfileEditorHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileEditorHelpToolStripMenuItem.Click
        System.Diagnostics.Process.Start(dir & "\ToonIt\Profiles\ProfEdit.chm")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        About.Show()
    End Sub

    Private Sub LicenseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseToolStripMenuItem.Click
        License.Show()
    End Sub

    Private Sub BuyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuyToolStripMenuItem.Click
        ' The shell opens the address with the system's default handler.
        System.Diagnostics.Process.Start("http://www.vendor.example/")
    End Sub

    Private Sub RegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem.Click
        Trial.Show()
    End Sub


    ''' <summary>
    ''' Keeps the text and HScrollBar1 within 0 to 255. Text that is not a whole number, including
    ''' an empty box or "1.5", becomes "0". For example, typing "300" sets the text to "255". That
    ''' change re-enters this handler, which moves the bar to 255, and the outer call then sets the
    ''' same value again. The bar's Minimum and Maximum must cover 0 to 255, because setting Value
    ''' outside them throws.
    ''' </summary>
    Private Sub txtHS1Value_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHS1Value.TextChanged
        Dim x As Integer
        If Not Integer.TryParse(txtHS1Value.Text, x) Then
            ' Rewriting the text re-enters this handler with "0", so the checks below always see a
            ' parsable number.
            txtHS1Value.Text = "0"
        End If
        If CDbl(txtHS1Value.Text) > 255 Then
            txtHS1Value.Text = "255"
            HScrollBar1.Value = CInt(txtHS1Value.Text)
        ElseIf CDbl(txtHS1Value.Text) < 1 Then
            txtHS1Value.Text = "0"
            HScrollBar1.Value = CInt(txtHS1Value.Text)
        Else
            HScrollBar1.Value = CInt(txtHS1Value.Text)
        End If
    End Sub
    ''' <summary>
    ''' Same clamping as for the Posterize level, but within 0 to 100 for the first parameter of the
    ''' second effect.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        Dim x As Integer
        If Not Integer.TryParse(TextBox4.Text, x) Then
            TextBox4.Text = "0"
        End If
        If CDbl(TextBox4.Text) > 100 Then
            TextBox4.Text = "100"
            HScrollBar4.Value = CInt(TextBox4.Text)
        ElseIf CDbl(TextBox4.Text) < 1 Then
            TextBox4.Text = "0"
            HScrollBar4.Value = CInt(TextBox4.Text)
        Else
            HScrollBar4.Value = CInt(TextBox4.Text)
        End If
    End Sub
    ''' <summary>
    ''' Same 0 to 100 clamping for the second parameter. An empty box snaps to "0".
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        Dim x As Integer
        If Not Integer.TryParse(TextBox5.Text, x) Then
            TextBox5.Text = "0"
        End If
        If CDbl(TextBox5.Text) > 100 Then
            TextBox5.Text = "100"
            HScrollBar5.Value = CInt(TextBox5.Text)
        ElseIf CDbl(TextBox5.Text) < 1 Then
            TextBox5.Text = "0"
            HScrollBar5.Value = CInt(TextBox5.Text)
        Else
            HScrollBar5.Value = CInt(TextBox5.Text)
        End If
    End Sub
    ''' <summary>
    ''' Same 0 to 100 clamping for the third parameter. Values over 100 become "100" in both the
    ''' text and the bar.
    ''' </summary>
    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        Dim x As Integer
        If Not Integer.TryParse(TextBox6.Text, x) Then
            TextBox6.Text = "0"
        End If
        If CDbl(TextBox6.Text) > 100 Then
            TextBox6.Text = "100"
            HScrollBar6.Value = CInt(TextBox6.Text)
        ElseIf CDbl(TextBox6.Text) < 1 Then
            TextBox6.Text = "0"
            HScrollBar6.Value = CInt(TextBox6.Text)
        Else
            HScrollBar6.Value = CInt(TextBox6.Text)
        End If
    End Sub

    Private Sub VideoHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoHelpToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/toonithelp.html")
    End Sub

    Private Sub FAQToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FAQToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/faq.html")
    End Sub


    ''' <summary>
    ''' Applies a fixed set of four values for each preset index from 0 to 40. Any other index, such
    ''' as -1, leaves the values unchanged. Each assignment to a bar raises ValueChanged, which
    ''' rewrites the matching text box and runs its clamping.
    ''' </summary>
    Private Sub cboFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFilter.SelectedIndexChanged
        ' A pending .efx load consumes the flag here and skips the table. The rebuild below still
        ' runs if a video is open.
        If openEFX Then
            openEFX = False
        ElseIf cboFilter.SelectedIndex() = 0 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 0
            HScrollBar5.Value = 0
            HScrollBar6.Value = 0
        ElseIf cboFilter.SelectedIndex() = 1 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 1
            HScrollBar5.Value = 50
            HScrollBar6.Value = 5
        ElseIf cboFilter.SelectedIndex() = 2 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 100
            HScrollBar5.Value = 5
            HScrollBar6.Value = 25
        ElseIf cboFilter.SelectedIndex() = 3 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 100
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 4 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 20
            HScrollBar5.Value = 1
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 5 Then
            ' Presets 5, 6, 20, 24, 27, 32, 35, 36 and 39 are the ones that set a Posterize level
            ' other than 255.
            HScrollBar1.Value = 8
            HScrollBar4.Value = 1
            HScrollBar5.Value = 100
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 6 Then
            HScrollBar1.Value = 8
            HScrollBar4.Value = 50
            HScrollBar5.Value = 5
            HScrollBar6.Value = 25
        ElseIf cboFilter.SelectedIndex() = 7 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 100
            HScrollBar5.Value = 1
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 8 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 1
            HScrollBar5.Value = 100
            HScrollBar6.Value = 10
        ElseIf cboFilter.SelectedIndex() = 9 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 50
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 10 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 5
            HScrollBar5.Value = 5
            HScrollBar6.Value = 5
        ElseIf cboFilter.SelectedIndex() = 11 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 0
            HScrollBar5.Value = 0
            HScrollBar6.Value = 0
        ElseIf cboFilter.SelectedIndex() = 12 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 100
            HScrollBar5.Value = 3
            HScrollBar6.Value = 3
        ElseIf cboFilter.SelectedIndex() = 13 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 50
            HScrollBar5.Value = 10
            HScrollBar6.Value = 5
        ElseIf cboFilter.SelectedIndex() = 14 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 2
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 15 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 100
            HScrollBar5.Value = 100
            HScrollBar6.Value = 100
        ElseIf cboFilter.SelectedIndex() = 16 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 4
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 17 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 2
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 18 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 20
            HScrollBar5.Value = 10
            HScrollBar6.Value = 10
        ElseIf cboFilter.SelectedIndex() = 19 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 4
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 20 Then
            HScrollBar1.Value = 16
            HScrollBar4.Value = 4
            HScrollBar5.Value = 4
            HScrollBar6.Value = 4
        ElseIf cboFilter.SelectedIndex() = 21 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 50
            HScrollBar5.Value = 5
            HScrollBar6.Value = 5
        ElseIf cboFilter.SelectedIndex() = 22 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 1
            HScrollBar5.Value = 1
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 23 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 1
            HScrollBar5.Value = 1
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 24 Then
            HScrollBar1.Value = 8
            HScrollBar4.Value = 100
            HScrollBar5.Value = 100
            HScrollBar6.Value = 100
        ElseIf cboFilter.SelectedIndex() = 25 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 2
            HScrollBar5.Value = 4
            HScrollBar6.Value = 8
        ElseIf cboFilter.SelectedIndex() = 26 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 4
            HScrollBar5.Value = 4
            HScrollBar6.Value = 4
        ElseIf cboFilter.SelectedIndex() = 27 Then
            HScrollBar1.Value = 7
            HScrollBar4.Value = 3
            HScrollBar5.Value = 3
            HScrollBar6.Value = 3
        ElseIf cboFilter.SelectedIndex() = 28 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 20
            HScrollBar5.Value = 10
            HScrollBar6.Value = 5
        ElseIf cboFilter.SelectedIndex() = 29 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 2
            HScrollBar5.Value = 2
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 30 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 4
            HScrollBar5.Value = 4
            HScrollBar6.Value = 4
        ElseIf cboFilter.SelectedIndex() = 31 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 20
            HScrollBar5.Value = 10
            HScrollBar6.Value = 10
        ElseIf cboFilter.SelectedIndex() = 32 Then
            HScrollBar1.Value = 12
            HScrollBar4.Value = 16
            HScrollBar5.Value = 2
            HScrollBar6.Value = 3
        ElseIf cboFilter.SelectedIndex() = 33 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 1
            HScrollBar5.Value = 1
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 34 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 1
            HScrollBar5.Value = 1
            HScrollBar6.Value = 1
        ElseIf cboFilter.SelectedIndex() = 35 Then
            HScrollBar1.Value = 4
            HScrollBar4.Value = 4
            HScrollBar5.Value = 4
            HScrollBar6.Value = 4
        ElseIf cboFilter.SelectedIndex() = 36 Then
            HScrollBar1.Value = 16
            HScrollBar4.Value = 8
            HScrollBar5.Value = 8
            HScrollBar6.Value = 8
        ElseIf cboFilter.SelectedIndex() = 37 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 8
            HScrollBar5.Value = 4
            HScrollBar6.Value = 2
        ElseIf cboFilter.SelectedIndex() = 38 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 2
            HScrollBar5.Value = 50
            HScrollBar6.Value = 25
        ElseIf cboFilter.SelectedIndex() = 39 Then
            HScrollBar1.Value = 15
            HScrollBar4.Value = 15
            HScrollBar5.Value = 15
            HScrollBar6.Value = 15
        ElseIf cboFilter.SelectedIndex() = 40 Then
            HScrollBar1.Value = 255
            HScrollBar4.Value = 30
            HScrollBar5.Value = 2
            HScrollBar6.Value = 1
        End If
        ' Once a video is open, every selection change, including one from a loaded .efx file,
        ' rebuilds the preview at once.
        If _file Then
            Effect()
        End If
    End Sub


    ''' <summary>
    ''' The bar and the text box update each other. The loop ends because setting a bar to the value
    ''' it already holds raises no further ValueChanged.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        txtHS1Value.Text = CStr(HScrollBar1.Value)
    End Sub
    Private Sub HScrollBar4_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar4.ValueChanged
        TextBox4.Text = CStr(HScrollBar4.Value)
    End Sub
    Private Sub HScrollBar5_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar5.ValueChanged
        TextBox5.Text = CStr(HScrollBar5.Value)
    End Sub
    Private Sub HScrollBar6_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar6.ValueChanged
        TextBox6.Text = CStr(HScrollBar6.Value)
    End Sub

    ''' <summary>
    ''' Playback is stopped before the dialog opens. Saving is offered only when the title carries
    ''' the full-version text set at load.
    ''' </summary>
    Private Sub SavToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavToolStripMenuItem.Click
        AxVideoEdit1.Stop()
        If Me.Text = "ToonIt Media Software -- Full Version" Then
            ' Only .wmv is offered as an output type.
            SaveFileDialog1.Filter = "wmv file(*.wmv)|*.wmv||"

            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Save.Show()
            End If
        Else
            MsgBox("This is a demo version")
        End If
    End Sub
    Private Sub OpenToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem1.Click
        AxVideoEdit1.Stop()
        ' Stops playback before a new file replaces the timeline.
        OpenFileDialog1.Filter = "All Files (*.*) |*.*|avi (*.avi) |*.avi|wmv (*.wmv)|*.wmv"

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The new duration becomes the end point for the clip and both effects in Effect.
            iDur = AxVideoEdit1.GetFileDuration(OpenFileDialog1.FileName)
            ' A reported duration of 0 is raised to 1.0 so the clip and effects still span a
            ' non-empty range.
            If iDur = 0 Then
                iDur = 1.0
            End If
            ' Setting the flag before Effect lets later preset changes rebuild the preview
            ' automatically.
            _file = True
            Effect()
        ElseIf Not _file Then
            iDur = 0
        End If
    End Sub
    ''' <summary>
    ''' Restores effect settings from an .efx file in the order written by the save handler:
    ''' Posterize level, the three parameters, then the preset index.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog2.Filter = "Effect Files (*.efx) |*.efx"
        OpenFileDialog2.InitialDirectory = dir & "\ToonIt\"

        If OpenFileDialog2.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Set before the index changes, so the selection handler keeps the loaded values
            ' instead of applying the preset table.
            openEFX = True
            ' The True argument lets the reader detect the encoding from a byte order mark.
            Dim InputFile As New System.IO.StreamReader(OpenFileDialog2.FileName, True)
            ' Each text assignment runs its TextChanged handler, which clamps the value and moves
            ' the matching bar. Out-of-range values in the file are therefore corrected. A missing
            ' line ends up as "0" because it fails the integer parse.
            txtHS1Value.Text = InputFile.ReadLine
            TextBox4.Text = InputFile.ReadLine
            TextBox5.Text = InputFile.ReadLine
            TextBox6.Text = InputFile.ReadLine
            ' The fifth line must be a valid index for the list. If the index changes, the event
            ' fires here and clears openEFX.
            cboFilter.SelectedIndex = CInt(InputFile.ReadLine)
            ' The same index raises no change event, so the handler is called here.
            If openEFX Then cboFilter_SelectedIndexChanged(cboFilter, EventArgs.Empty)
            InputFile.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the current settings as five CRLF-terminated lines in the order the open handler
    ''' reads them. The False argument overwrites any existing file.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveFileDialog2.Filter = "Effect Files (*.efx) |*.efx"
        SaveFileDialog2.InitialDirectory = dir & "\ToonIt\"

        If SaveFileDialog2.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim OutputFile As New System.IO.StreamWriter(SaveFileDialog2.FileName, False)

            OutputFile.Write(txtHS1Value.Text & vbCrLf)
            OutputFile.Write(TextBox4.Text & vbCrLf)
            OutputFile.Write(TextBox5.Text & vbCrLf)
            OutputFile.Write(TextBox6.Text & vbCrLf)
            ' The preset index is written last. Its position has to match the fifth ReadLine in
            ' the open handler.
            OutputFile.Write(cboFilter.SelectedIndex.ToString() & vbCrLf)
            OutputFile.Close()

        End If
    End Sub


    ''' <summary>
    ''' The shell opens the download address with the system's default handler.
    ''' </summary>
    Private Sub MovieMaker26ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovieMaker26ToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://vendor.example/MM26_ENU.msi")
    End Sub

End Class
