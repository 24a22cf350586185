' Lets the user choose a WMV output profile and renders the file picked in Form1's open dialog to
' the path in Form1's save dialog. On load it lists the control's built-in WMV profiles and any
' custom .prx profiles found under My Documents\ToonIt\Profiles. On OK it adds the source video
' and audio, layers a posterize and a toon effect using Form1's filter and slider values, then
' starts the save. Processing events update the progress bar, Complete fills it and closes the
' form, and Cancel stops the render.
Imports System.IO

Public Class Save

    ''' <summary>
    ''' Base folder for custom profiles; Save_Load and btnOK_Click both append the same
    ''' "\ToonIt\Profiles\" suffix, so the two paths must stay identical.
    ''' </summary>
    Dim dir As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' Holds the source duration, which also sets the end of both effects; it is only set when
    ''' Form1 has a source file name.
    ''' </summary>
    Dim iDur As Double
    Private Sub Save_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AxVideoEdit1.LicenseKey = "YOUR-LICENSE-KEY"

        Dim path As String = dir & "\ToonIt\Profiles\"
        ' A missing Profiles folder lists no custom profiles.
        Dim files() As String = If(Directory.Exists(path), Directory.GetFiles(path, "*.prx"), New String() {})
        Dim f As String
        For Each f In files
            ' Shows only the bare profile name, e.g. "...\Profiles\HD.prx" becomes "HD", so that
            ' btnOK_Click can rebuild the full path from the selected item.
            cboWMVProfiles.Items.Add(f.Replace(path, "").Replace(".prx", ""))
        Next f

        Dim i As Integer
        ' Profiles are added in index order, so codecList.SelectedIndex can be passed straight to
        ' WMVProfile.
        For i = 0 To AxVideoEdit1.WMVProfiles.Count - 1
            codecList.Items.Add(AxVideoEdit1.WMVProfiles.FindWMVProfileName(i))
        Next i

        ' Setting index 0 on an empty ComboBox throws ArgumentOutOfRangeException, and the custom
        ' profile list is empty when no .prx file is there.
        codecList.SelectedIndex = 0
        If cboWMVProfiles.Items.Count > 0 Then cboWMVProfiles.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Both option handlers run the same check, so only the list that matches the checked option is
    ''' enabled.
    ''' </summary>
    Private Sub optoutputwmv8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optoutputwmv8.CheckedChanged
        If optoutputwmv8.Checked Then
            codecList.Enabled = True
            cboWMVProfiles.Enabled = False
        ElseIf optoutputwmv9.Checked Then
            codecList.Enabled = False
            cboWMVProfiles.Enabled = True
        End If
    End Sub

    Private Sub optoutputwmv9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optoutputwmv9.CheckedChanged
        If optoutputwmv8.Checked Then
            codecList.Enabled = True
            cboWMVProfiles.Enabled = False
        ElseIf optoutputwmv9.Checked Then
            codecList.Enabled = False
            cboWMVProfiles.Enabled = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim bStart As Boolean
        AxVideoEdit1.InitControl()

        If Form1.OpenFileDialog1.FileName <> "" Then
            iDur = AxVideoEdit1.GetFileDuration(Form1.OpenFileDialog1.FileName)
            AxVideoEdit1.AddVideo(Form1.OpenFileDialog1.FileName, 0, iDur, 0)
            AxVideoEdit1.AddAudio(Form1.OpenFileDialog1.FileName, 0, iDur)
        End If

        ' A total duration of zero means no clip was added, so nothing is rendered.
        If AxVideoEdit1.GetTotalDuration = 0 Then
            MsgBox("Timeline empty, cannot processed")
            Exit Sub
        Else
            ' The effect settings are passed as strings taken from Form1's current control values.
            AxVideoEdit1.AddEffect(VIDEOEDITLib.MYEFFECT.GF_POSTERIZE, 0, iDur, "Posterize", Form1.HScrollBar1.Value.ToString, 0, 0)
            AxVideoEdit1.AddEffect(VIDEOEDITLib.MYEFFECT.GF_TOONIT, 0, iDur, Form1.cboFilter.SelectedIndex.ToString, Form1.HScrollBar4.Value.ToString, Form1.HScrollBar5.Value.ToString, Form1.HScrollBar6.Value.ToString)

            If optoutputwmv8.Checked = True Then
                AxVideoEdit1.OutputWMV = True
                AxVideoEdit1.WMVProfile = codecList.SelectedIndex
            ElseIf optoutputwmv9.Checked = True Then
                AxVideoEdit1.OutputWMV = True
                ' Adds the folder and extension back to the name that Save_Load trimmed.
                AxVideoEdit1.WMVCustomFileName = dir & "\ToonIt\Profiles\" & cboWMVProfiles.SelectedItem & ".prx"
            End If

            Form1.SaveFileDialog1.Filter = "wmv file(*.wmv)|*.wmv||"
            bStart = AxVideoEdit1.Save(Form1.SaveFileDialog1.FileName)
        End If
    End Sub

    Private Sub AxVideoEdit1_Complete(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AxVideoEdit1.Complete
        ProgressBar1.Value = ProgressBar1.Maximum
        Me.Close()
    End Sub

    Private Sub AxVideoEdit1_Processing(ByVal sender As System.Object, ByVal e As AxVIDEOEDITLib._DVideoEditEvents_ProcessingEvent) Handles AxVideoEdit1.Processing
        ' A ProgressBar throws if Value goes above Maximum, so the maximum is updated first, and
        ' only when a nonzero duration is reported.
        If e.iDuration <> 0 Then
            ProgressBar1.Maximum = e.iDuration
        End If
        ProgressBar1.Value = e.iCurPos
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Stops the render and resets the bar, but leaves the form open.
        AxVideoEdit1.Stop()
        ProgressBar1.Value = 0
    End Sub
End Class
