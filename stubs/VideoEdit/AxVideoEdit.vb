' Stand-in for the VideoEdit ActiveX control (COM, Windows only), which can't be had here: only
' the members that Form1 and Save call. The media work is handed on to Debian's ffmpeg and
' ffprobe. The control's cartoon renderer (MYEFFECT_KB) is not rebuilt: Preview writes the
' recorded effects on the frame as text, and Save applies only Posterize.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports VIDEOEDITLib

Namespace AxVIDEOEDITLib
    Public Class _DVideoEditEvents_ProcessingEvent
        Public iCurPos As Integer
        Public iDuration As Integer

        Public Sub New(ByVal iCurPos As Integer, ByVal iDuration As Integer)
            Me.iCurPos = iCurPos
            Me.iDuration = iDuration
        End Sub
    End Class

    Public Delegate Sub _DVideoEditEvents_ProcessingEventHandler(ByVal sender As Object, ByVal e As _DVideoEditEvents_ProcessingEvent)

    Public Class AxVideoEdit
        Inherits Control
        Implements ISupportInitialize

        Private Class Clip
            Public File As String
            Public StartTime As Double
            Public EndTime As Double
        End Class

        Private Class Effect
            Public Kind As MYEFFECT
            Public Params() As String
        End Class

        Private ReadOnly videoClips As New List(Of Clip)
        Private ReadOnly audioClips As New List(Of Clip)
        Private ReadOnly effects As New List(Of Effect)
        Private saving As Process

        Public Event Complete As EventHandler
        Public Event Processing As _DVideoEditEvents_ProcessingEventHandler

        ''' <summary>
        ''' A control made from an ActiveX type library derives from AxHost, whose OcxState setter
        ''' restores the control's saved properties. This stub derives from Control instead, so the
        ''' value is only kept and nothing reads it.
        ''' </summary>
        Public Property OcxState As AxHost.State
        Public Property LicenseKey As String
        Public Property OutputWMV As Boolean
        Public Property WMVProfile As Integer
        Public Property WMVCustomFileName As String = ""
        Public ReadOnly Property WMVProfiles As New WMVProfileList

        Public Sub New()
            BackColor = Color.Black
            BackgroundImageLayout = ImageLayout.Zoom
        End Sub

        ''' <summary>
        ''' AxHost puts off creating the ActiveX control until EndInit. This stub has nothing to
        ''' create, so BeginInit and EndInit both do nothing.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub InitControl()
            videoClips.Clear()
            audioClips.Clear()
            effects.Clear()
        End Sub

        Public Sub AddVideo(ByVal file As String, ByVal startTime As Double, ByVal endTime As Double, ByVal track As Integer)
            videoClips.Add(New Clip With {.File = file, .StartTime = startTime, .EndTime = endTime})
        End Sub

        Public Sub AddAudio(ByVal file As String, ByVal startTime As Double, ByVal endTime As Double)
            audioClips.Add(New Clip With {.File = file, .StartTime = startTime, .EndTime = endTime})
        End Sub

        Public Sub AddEffect(ByVal kind As MYEFFECT, ByVal startTime As Double, ByVal endTime As Double, ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As String)
            effects.Add(New Effect With {.Kind = kind, .Params = {p1, p2, p3, p4}})
        End Sub

        Public Function GetTotalDuration() As Double
            Return videoClips.Sum(Function(c) c.EndTime - c.StartTime)
        End Function

        ''' <summary>Seconds of media in the file, or 0 when ffprobe can't read it.</summary>
        Public Function GetFileDuration(ByVal file As String) As Double
            Dim seconds As Double
            Double.TryParse(RunTool("ffprobe", "-v error -show_entries format=duration -of default=nw=1:nk=1 " & Quote(file)), NumberStyles.Float, CultureInfo.InvariantCulture, seconds)
            Return seconds
        End Function

        ''' <summary>Shows the timeline's first frame, posterized, with the recorded effects written on it.</summary>
        Public Sub Preview()
            If videoClips.Count = 0 Then Return
            Dim first As Clip = videoClips(0)
            Dim frameFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
            RunTool("ffmpeg", "-v error -y -ss " & Seconds(first.StartTime) & " -i " & Quote(first.File) & " -frames:v 1 -vf " & PosterizeFilter() & " " & Quote(frameFile))
            Dim frame As Bitmap
            If File.Exists(frameFile) Then
                Using loaded As New Bitmap(frameFile)
                    frame = New Bitmap(loaded)
                End Using
                File.Delete(frameFile)
            Else
                frame = New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
            End If
            Using g As Graphics = Graphics.FromImage(frame)
                Dim text As String = String.Join(vbLf, effects.Select(Function(fx) fx.Kind.ToString() & ": " & String.Join(", ", fx.Params)))
                g.FillRectangle(Brushes.Black, New RectangleF(New PointF(4, 4), g.MeasureString(text, Font)))
                g.DrawString(text, Font, Brushes.Yellow, 4, 4)
            End Using
            BackgroundImage = frame
        End Sub

        ''' <summary>
        ''' Starts ffmpeg on the timeline and returns True; Processing and Complete follow on the UI
        ''' thread. False, with nothing started, for an empty timeline or an unreadable custom profile.
        ''' </summary>
        Public Function Save(ByVal file As String) As Boolean
            If videoClips.Count = 0 Then Return False
            Dim bitrate As Integer
            If WMVCustomFileName <> "" Then
                Try
                    Dim profile As New Xml.XmlDocument()
                    profile.Load(WMVCustomFileName)
                    bitrate = Integer.Parse(profile.SelectSingleNode("//streamconfig/@bitrate").Value, CultureInfo.InvariantCulture)
                Catch ex As Exception
                    Return False
                End Try
            Else
                bitrate = WMVProfiles.Bitrate(WMVProfile)
            End If

            Dim args As String = "-v error -y" & Input(videoClips(0))
            If audioClips.Count > 0 Then args &= Input(audioClips(0)) & " -map 0:v:0 -map 1:a:0?"
            args &= " -vf " & PosterizeFilter() & " -c:v wmv2 -b:v " & bitrate & " -c:a wmav2 -b:a 64k -progress pipe:1 -nostats " & Quote(file)
            Dim duration As Integer = CInt(Math.Round(GetTotalDuration()))
            If Not IsHandleCreated Then CreateHandle()
            Dim ffmpeg As Process = StartTool("ffmpeg", args)
            saving = ffmpeg
            RaiseEvent Processing(Me, New _DVideoEditEvents_ProcessingEvent(0, duration))
            Threading.Tasks.Task.Run(Sub() Follow(ffmpeg, duration))
            Return True
        End Function

        Public Sub [Stop]()
            Dim running As Process = saving
            saving = Nothing
            If running IsNot Nothing AndAlso Not running.HasExited Then running.Kill()
        End Sub

        ' Reads ffmpeg's progress lines and reports each step, then Complete unless Stop ended it.
        Private Sub Follow(ByVal ffmpeg As Process, ByVal duration As Integer)
            Dim line As String = ffmpeg.StandardOutput.ReadLine()
            While line IsNot Nothing
                Dim micros As Long
                If line.StartsWith("out_time_us=") AndAlso Long.TryParse(line.Substring(12), micros) Then
                    Dim position As Integer = CInt(Math.Min(Math.Max(micros \ 1000000, 0), duration))
                    BeginInvoke(Sub() RaiseEvent Processing(Me, New _DVideoEditEvents_ProcessingEvent(position, duration)))
                End If
                line = ffmpeg.StandardOutput.ReadLine()
            End While
            ffmpeg.WaitForExit()
            If saving Is ffmpeg Then BeginInvoke(Sub() RaiseEvent Complete(Me, EventArgs.Empty))
        End Sub

        Private Function PosterizeFilter() As String
            Dim posterize As Effect = effects.FirstOrDefault(Function(fx) fx.Kind = MYEFFECT.MYEFFECT_FILTER AndAlso fx.Params(0) = "Posterize")
            If posterize Is Nothing Then Return "null"
            ' Colors is the number of levels kept in each channel.
            Dim levels As Integer = Math.Max(CInt(posterize.Params(1)), 2)
            Dim channel As String = "'trunc(val*" & levels & "/256)*255/" & (levels - 1) & "'"
            Return "lutrgb=r=" & channel & ":g=" & channel & ":b=" & channel
        End Function

        Private Shared Function Input(ByVal clip As Clip) As String
            Return " -ss " & Seconds(clip.StartTime) & " -t " & Seconds(clip.EndTime - clip.StartTime) & " -i " & Quote(clip.File)
        End Function

        Private Shared Function Seconds(ByVal value As Double) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Quote(ByVal file As String) As String
            Return """" & file & """"
        End Function

        Private Shared Function StartTool(ByVal tool As String, ByVal args As String) As Process
            Return Process.Start(New ProcessStartInfo(tool, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        End Function

        Private Shared Function RunTool(ByVal tool As String, ByVal args As String) As String
            Using run As Process = StartTool(tool, args)
                Dim output As String = run.StandardOutput.ReadToEnd()
                run.WaitForExit()
                Return output
            End Using
        End Function
    End Class
End Namespace
