Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Drives the program's own forms in this process. Every test runs on one UI thread with a message
''' loop, as the program does: My.Forms keeps its default instances per thread. Modal dialogs are
''' answered by a WinForms timer, so the code after ShowDialog runs as it does for a user.
''' </summary>
Module Ui
    Private ReadOnly Pump As Control = StartPump()
    Private ReadOnly TestKeys As New List(Of String)
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Function StartPump() As Control
        Dim ready As New ManualResetEventSlim()
        Dim pumpControl As Control = Nothing
        Dim loopThread As New Thread(Sub()
                                         pumpControl = New Control()
                                         Dim handle As IntPtr = pumpControl.Handle
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
        loopThread.IsBackground = True
        loopThread.SetApartmentState(ApartmentState.STA)
        loopThread.Start()
        ready.Wait()
        Return pumpControl
    End Function

    Public ReadOnly Property Forms As ToonIt.My.MyProject.MyForms
        Get
            Return ToonIt.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Runs a test on the UI thread as a fresh start: default settings, no default form instances.
    ''' Afterwards closes what it left open and removes its registry keys.
    ''' </summary>
    Public Sub Run(ByVal steps As Action)
        Dim failure As Exception = Nothing
        Pump.Invoke(Sub()
                        Try
                            ToonIt.My.MySettings.Default.Reset()
                            steps()
                        Catch ex As Exception
                            failure = ex
                        Finally
                            CloseAll()
                        End Try
                    End Sub)
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub CloseAll()
        For round As Integer = 1 To 5
            For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                open.Close()
            Next
        Next
        Forms.Trial = Nothing
        Forms.Tip = Nothing
        Forms.Form1 = Nothing
        Forms.Save = Nothing
        Forms.About = Nothing
        Forms.License = Nothing
        For Each name As String In TestKeys
            Registry.LocalMachine.OpenSubKey("Software", True).DeleteSubKeyTree(name, False)
        Next
        TestKeys.Clear()
    End Sub

    ''' <summary>The default Trial, keeping its state under a registry key of the test's own.</summary>
    Public Function TrialWithOwnKey() As ToonIt.Trial
        Dim name As String = "ToonItTest" & Guid.NewGuid().ToString("N")
        TestKeys.Add(name)
        Forms.Trial.RegSubKeyName = name
        Return Forms.Trial
    End Function

    ''' <summary>Stores a first-run date as Trial.CreateRegKeys does.</summary>
    Public Sub StoreFirstRun(ByVal trial As ToonIt.Trial, ByVal firstRun As Date)
        Dim rkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True).CreateSubKey(trial.RegSubKeyName)
        rkey.SetValue("UserSettings", trial.Encrypt(firstRun.Day.ToString()))
        rkey.SetValue("operatingsystem", trial.Encrypt(firstRun.Month.ToString()))
        rkey.SetValue("GUID", trial.Encrypt(firstRun.Year.ToString()))
        rkey.Close()
    End Sub

    Public Function StoredValue(ByVal trial As ToonIt.Trial, ByVal name As String) As Object
        Using rkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\" & trial.RegSubKeyName)
            Return If(rkey Is Nothing, Nothing, rkey.GetValue(name))
        End Using
    End Function

    ''' <summary>Clicks a button, a menu item or any other control, as a user would.</summary>
    Public Sub Click(ByVal target As Object)
        If TypeOf target Is IButtonControl Then
            DirectCast(target, IButtonControl).PerformClick()
        ElseIf TypeOf target Is ToolStripItem Then
            DirectCast(target, ToolStripItem).PerformClick()
        Else
            GetType(Control).GetMethod("OnClick", Hidden).Invoke(target, {EventArgs.Empty})
        End If
    End Sub

    ''' <summary>
    ''' Runs steps while a timer hands every form of the given type that opens to answer, once each.
    ''' </summary>
    Public Sub Answering(ByVal formType As String, ByVal answer As Action(Of Form), ByVal steps As Action)
        Dim answered As New HashSet(Of Form)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If open.GetType().Name = formType AndAlso open.Visible AndAlso answered.Add(open) Then answer(open)
                                       Next
                                   End Sub
            timer.Start()
            steps()
        End Using
    End Sub

    ''' <summary>Runs steps, closing each message box they show; returns the messages.</summary>
    Public Function Messages(ByVal steps As Action) As List(Of String)
        Dim shown As New List(Of String)
        Answering("MessageBoxForm", Sub(box)
                                        shown.Add(CStr(box.GetType().GetField("msgbox_text", Hidden).GetValue(box)))
                                        box.Close()
                                    End Sub, steps)
        Return shown
    End Function

    ''' <summary>
    ''' Runs steps, answering the file dialog they open with fileName, or cancelling it for Nothing.
    ''' </summary>
    Public Sub ChooseFile(ByVal dialog As FileDialog, ByVal fileName As String, ByVal steps As Action)
        Answering("DialogForm", Sub(form)
                                    If fileName Is Nothing Then
                                        Click(GetType(FileDialog).GetField("cancelButton", Hidden).GetValue(dialog))
                                    Else
                                        DirectCast(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox).Text = fileName
                                        Click(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dialog))
                                    End If
                                End Sub, steps)
    End Sub

    ''' <summary>Keeps the message loop going until done is True; False after the time runs out.</summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        While Not done()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function
End Module
