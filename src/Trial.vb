' Runs the trial-gate form shown at startup. On load it checks for a debugger, reads the first-run
' date and registration values kept under a subkey of HKEY_LOCAL_MACHINE\Software, and works out
' how many trial days have passed. FillBar turns that count into a split progress bar and a
' message. Encrypt/Decrypt use the field key for the stored date, while EncryptU/DecryptU use the
' register form's skey for registration values. An overrun trial or a clock set back writes
' Enable=1, which disables the trial button on later loads, while a matching registration and
' motherboard ID opens Form1 directly.
Imports Microsoft.Win32

Public Class Trial

    'Modifiable by user
    Public TrialPeriod As Integer = 15
    Public BuyNowURL As String = "http://www.shop.example/buytoonit.html"
    Public RegSubKeyName As String = "Software\\MS\\Users\\Enum4"
    ''' <summary>
    ''' Key for Encrypt and Decrypt, which protect only the stored first-run date; registration
    ''' values go through the register form's skey instead.
    ''' </summary>
    Dim key As New ToonIt.Encryption.Data("YOUR-ENCRYPTION-KEY")
    Public SilentStart As Boolean = False
    Public SupportMe As Boolean = True
    Public CreateKeys As Boolean = True
    Public EncryptKeys As Boolean = True
    ''' <summary>
    ''' These four values give the full bar rectangle, which FillBar splits between UsedTrialBar and
    ''' TrialPeriodDisplay.
    ''' </summary>
    Public ProgressBarStartingX As Integer = 8
    Public ProgressBarStartingY As Integer = 120
    Public ProgressBarWidth As Integer = 624
    Public ProgressBarHeight As Integer = 32

    Public hash As New Encryption.Hash(Encryption.Hash.Provider.SHA512)
    Dim chkDebug As Integer = IsDebuggerPresent()

    ''' <summary>
    ''' Load sets InTrial to False on expiry, on a clock set back, on a stored lock or on a full
    ''' registration; FullVersion becomes True only when both the registration and the hardware ID
    ''' match.
    ''' </summary>
    Public InTrial As Boolean = True
    Public FullVersion As Boolean = False
    Public UsedTrialDays As String = ""

    Public Declare Ansi Function IsDebuggerPresent Lib "kernel32" Alias "IsDebuggerPresent" () As Integer

    Public Declare Ansi Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As IntPtr

    Public Declare Ansi Function FreeLibrary Lib "kernel32" Alias "FreeLibrary" (ByVal hLibModule As IntPtr) As Integer

    Public Declare Ansi Function GetProcAddress Lib "kernel32" Alias "GetProcAddress" (ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr

    ''' <summary>
    ''' Goes straight to Form1 when the skip box on Tip is ticked, otherwise shows Tip, then closes
    ''' this form.
    ''' </summary>
    Sub LoadProgramUnreg(ByVal DaysUsed As String)
        If Tip.ckbNoTip.Checked = True Then
            Form1.Show()
        Else
            Tip.Show()
        End If
        Me.Close()
    End Sub

    Sub LoadProgramReg(ByVal UserName As String, ByVal SerialNumber As String)
        ' Each dash is inserted into the already lengthened string, so "ABCDEFGHIJKLMNOP" becomes
        ' "ABCD-EFG-HIJ-KLMNOP".
        SerialNumber = SerialNumber.Insert(4, "-")
        SerialNumber = SerialNumber.Insert(8, "-")
        SerialNumber = SerialNumber.Insert(12, "-")

        If Tip.ckbNoTip.Checked = True Then
            Form1.Show()
        Else
            Tip.Show()
        End If
        Me.Close()
    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub FillBar(ByVal DaysUsed As Integer, ByVal TotalDays As Integer)
        Dim ProgressBarPercentage As Double
        If TotalDays < 0 Then
            MsgBox("An error has occurred!" & vbCr & vbCr & "The author has alloted you a trial period less than zero days, which is impossible. Please contact the author and tell him/her of this error.")
            Application.Exit()
        End If

        ' With TotalDays 0, a non-negative DaysUsed lands in one of the first two branches, so the
        ' divisions below are not reached with a zero divisor.
        If DaysUsed > TotalDays Then
            unregbutton.Enabled = False
            TrialText.Text = "Your trial has expired!"

            UsedTrialBar.Size = New Size(ProgressBarWidth, ProgressBarHeight)
            UsedTrialBar.Location = New Point(ProgressBarStartingX, ProgressBarStartingY)
            TrialPeriodDisplay.Visible = False

        ElseIf DaysUsed = TotalDays Then
            TrialText.Text = "Your trial has expired!"
            unregbutton.Enabled = False

            UsedTrialBar.Size = New Size(ProgressBarWidth, ProgressBarHeight)
            UsedTrialBar.Location = New Point(ProgressBarStartingX, ProgressBarStartingY)
            TrialPeriodDisplay.Visible = False
        Else
            ' Example: width 624, 15 days, 5 used gives 624/15*5 = 208, so the remaining part is
            ' 416 wide, the used part is 208 wide starting at X 8+416 = 424, and the text says 10
            ' days remain; the Double widths are converted to Integer for Size.
            ProgressBarPercentage = DaysUsed / TotalDays
            TrialPeriodDisplay.Size = New Size(ProgressBarWidth - (ProgressBarWidth / TotalDays * DaysUsed), ProgressBarHeight)
            TrialText.Text = "You have " & (TotalDays - DaysUsed) & " days remaining in your free trial period."
            UsedTrialBar.Size = New Size((ProgressBarWidth / TotalDays * DaysUsed), ProgressBarHeight)
            UsedTrialBar.Location = New Point(ProgressBarStartingX + (ProgressBarWidth - (ProgressBarWidth / TotalDays * DaysUsed)), (ProgressBarStartingY))
        End If

    End Sub

    ''' <summary>
    ''' Reads the first 14 bytes of IsDebuggerPresent's code in kernel32 and ends the process with a
    ''' message if any byte equals 204; End stops everything at once, without the normal form
    ''' closing.
    ''' </summary>
    Public Sub AntiDebug()
        Dim pDebugBreak As IntPtr
        Dim api As IntPtr

        'set up our own GetProcAddress call for the IsDebuggerPresent

        'load the kernel32.dll
        api = LoadLibrary("kernel32")

        'retrieve requested address
        pDebugBreak = GetProcAddress(api, "IsDebuggerPresent")

        ' peek into the process memory space...
        ' note the obvious hole here..we get 14 bytes worth of code, but just look for 204..
        ' which isn't necessarily the correct op code, that's why we put some content
        ' checking in
        Dim HexStringBytes(13) As Byte
        ' Marshal.Copy reads unmanaged memory at the function's address straight into the managed
        ' array.
        Runtime.InteropServices.Marshal.Copy(pDebugBreak, HexStringBytes, 0, HexStringBytes.Length)

        Dim IsBreak As Boolean = False
        For lp = 0 To HexStringBytes.Length - 1
            If HexStringBytes(lp) = 204 Then
                ' gotcha!
                IsBreak = True
                Exit For
            End If
        Next

        ' cleanup
        FreeLibrary(api)

        ' moment of truth
        If IsBreak = True Then
            MsgBox("Please close your debugging application and restart the program")
            End 'die here....
        End If
    End Sub

    Sub CreateRegKeys()
        Try
            ' The parts are kept as strings so that, when EncryptKeys is on, they can be replaced
            ' by the hex text that Encrypt returns.
            Dim CurrentDate As CurrentDate
            CurrentDate.Day = System.DateTime.Now.Day.ToString
            CurrentDate.Month = System.DateTime.Now.Month.ToString
            CurrentDate.Year = System.DateTime.Now.Year.ToString

            If EncryptKeys = True Then
                CurrentDate.Day = Encrypt(CurrentDate.Day)
                CurrentDate.Month = Encrypt(CurrentDate.Month)
                CurrentDate.Year = Encrypt(CurrentDate.Year)
            End If

            Dim rkey As RegistryKey
            ' Needs write access to HKEY_LOCAL_MACHINE; any failure is swallowed by the empty
            ' Catch, leaving no keys and showing no message.
            rkey = Registry.LocalMachine.OpenSubKey("Software", True)
            rkey = rkey.CreateSubKey(RegSubKeyName)
            ' The day goes under UserSettings and the month under operatingsystem; Load reads them
            ' back with the names crossed and passes them to DiffDate crossed again, so the date
            ' is rebuilt as month/day/year.
            rkey.SetValue("UserSettings", CurrentDate.Day)
            rkey.SetValue("operatingsystem", CurrentDate.Month)
            rkey.SetValue("GUID", CurrentDate.Year)
            rkey.Close()
        Catch e As Exception

        End Try
    End Sub

    Structure CurrentDate
        Dim Day As String
        Dim Month As String
        Dim Year As String
    End Structure

    ''' <summary>
    ''' Joins the parts as month/day/year, lets CDate parse that under the current culture, and
    ''' returns the whole days from that date to now; any parse failure, such as empty parts,
    ''' returns 0.
    ''' </summary>
    Public Function DiffDate(ByVal OrigDay As String, ByVal OrigMonth As String, ByVal OrigYear As String)
        Try
            Dim RegDate As Date = CDate(OrigMonth & "/" & OrigDay & "/" & OrigYear)
            DiffDate = DateDiff(DateInterval.Day, RegDate, Date.Now)
        Catch
            DiffDate = 0
        End Try

    End Function

    ''' <summary>
    ''' Encrypts with Rijndael under the field key and returns hex, so the result fits in a registry
    ''' string value.
    ''' </summary>
    Function Encrypt(ByVal text As String)
        Dim rij As New ToonIt.Encryption.Symmetric(ToonIt.Encryption.Symmetric.Provider.Rijndael, True)
        Dim encrypted As ToonIt.Encryption.Data = rij.Encrypt(New ToonIt.Encryption.Data(text), key)
        Encrypt = encrypted.ToHex
    End Function

    ''' <summary>
    ''' Reverses Encrypt; on any failure the empty Catch leaves the untyped result as Nothing.
    ''' </summary>
    Function Decrypt(ByVal hexstream As String)
        Try
            Dim rij As New ToonIt.Encryption.Symmetric(ToonIt.Encryption.Symmetric.Provider.Rijndael, True)
            Dim ciphertext, cleartext As ToonIt.Encryption.Data
            ciphertext = New ToonIt.Encryption.Data
            ciphertext.Hex = hexstream
            cleartext = rij.Decrypt(ciphertext, key)
            Decrypt = cleartext.ToString
        Catch
        End Try

    End Function

    Function DecryptU(ByVal hexstream As String)
        Try
            ' A register form is created only to read its skey, so registration values use a
            ' different key from the date values.
            Dim reg As New register
            Dim rij As New ToonIt.Encryption.Symmetric(ToonIt.Encryption.Symmetric.Provider.Rijndael, True)
            Dim ciphertext, cleartext As ToonIt.Encryption.Data
            ciphertext = New ToonIt.Encryption.Data
            ciphertext.Hex = hexstream
            cleartext = rij.Decrypt(ciphertext, reg.skey)
            DecryptU = cleartext.ToString
        Catch
        End Try

    End Function

    Function EncryptU(ByVal text As String)
        Dim reg As New register
        Dim rij As New ToonIt.Encryption.Symmetric(ToonIt.Encryption.Symmetric.Provider.Rijndael, True)
        Dim encrypted As ToonIt.Encryption.Data = rij.Encrypt(New ToonIt.Encryption.Data(text), reg.skey)
        EncryptU = encrypted.ToHex
    End Function

    ''' <summary>
    ''' Hold the decrypted USERID and LOCALPATH values for use outside this form.
    ''' </summary>
    Public RN = ""
    Public RC = ""

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '########## Anti-Debugger #########
        AntiDebug()
        '##################################

        Dim day, month, year, RUID, RLP, MID, Enable As String

        Dim rkey As RegistryKey
        ' Opening Software as writable and calling CreateSubKey makes sure the subkey exists, so
        ' the read-only open below finds a key on a first run.
        rkey = Registry.LocalMachine.OpenSubKey("Software", True)
        rkey = rkey.CreateSubKey(RegSubKeyName)

        rkey = Registry.LocalMachine.OpenSubKey(("Software\\" & RegSubKeyName))
        month = rkey.GetValue("UserSettings", "").ToString
        day = rkey.GetValue("operatingsystem", "").ToString
        year = rkey.GetValue("GUID", "").ToString
        RUID = rkey.GetValue("USERID", "").ToString
        RLP = rkey.GetValue("LOCALPATH", "").ToString
        MID = rkey.GetValue("CompID", "").ToString
        Enable = rkey.GetValue("Enable", "").ToString
        rkey.Close()

        ' With CreateKeys off, a missing date counts as tampering; Exit Sub is needed because
        ' Application.Exit does not stop this handler.
        If CreateKeys = False Then
            If month = "" Then
                MsgBox("The registration information has been tampered with, and the program has been shut down.", MsgBoxStyle.Critical, "Tamper Error!")
                Application.Exit()
                Exit Sub
            End If
        Else
            If CreateKeys = True Then
                If month = "" Then
                    ' The locals read above are not refreshed after the keys are written, so on a
                    ' first run they still hold no usable date.
                    CreateRegKeys()
                End If
            End If
        End If

        If EncryptKeys = True Then
            month = Decrypt(month)
            day = Decrypt(day)
            year = Decrypt(year)
        End If

        UsedTrialDays = (DiffDate(month, day, year))

        FillBar(DiffDate(month, day, year), TrialPeriod)

        ' Only a count above TrialPeriod writes the lock; a count of exactly TrialPeriod already
        ' shows as expired in FillBar but leaves Enable untouched.
        If DiffDate(month, day, year) > TrialPeriod Then
            unregbutton.Enabled = False
            InTrial = False
            Dim rkey2 As RegistryKey
            rkey2 = Registry.LocalMachine.OpenSubKey("Software", True)
            rkey2 = rkey2.CreateSubKey(RegSubKeyName)
            rkey2.SetValue("Enable", "1")
            rkey2.Close()
        End If

        If day <> "" Then
            ' Here day holds the month, so RPD reads month/day/year, which the en-US format
            ' parses; a stored date later than now means the clock was set back.
            Dim RPD As String = day & "/" & month & "/" & year

            Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
            Dim RegisteredDate As DateTime = DateTime.Parse(RPD, culture.DateTimeFormat)

            If DateTime.Now.CompareTo(RegisteredDate) < 0 Then
                unregbutton.Enabled = False
                InTrial = False
                Dim rkey2 As RegistryKey
                rkey2 = Registry.LocalMachine.OpenSubKey("Software", True)
                rkey2 = rkey2.CreateSubKey(RegSubKeyName)
                rkey2.SetValue("Enable", "1")
                rkey2.Close()
            End If
        End If

        ' Enable was read before this load wrote any lock, so a lock set above takes effect on the
        ' next start; the warning shows only while FillBar has left the remaining-days bar
        ' visible.
        If Enable = "1" Then
            unregbutton.Enabled = False
            InTrial = False
            If TrialPeriodDisplay.Visible = True Then
                MsgBox("The system clock has been manually changed, and the application has been locked out to prevent unauthorized access!", MsgBoxStyle.Critical, "Tamper Warning!")
            End If
        End If

        If SupportMe = False Then
            About.Visible = False
        Else
            About.Visible = True
        End If

        If RUID <> "" Then
            RN = DecryptU(RUID)
            RC = DecryptU(RLP)

            ' Remove keeps the first 16 characters of the stored USERID, which must equal the
            ' decrypted LOCALPATH; the encrypted motherboard ID must then equal CompID, which ties
            ' the registration to this machine.
            If RUID.Remove(16, RUID.Length - 16) = DecryptU(RLP) Then
                If EncryptU(HardwareMotherboardID.nsMotherBoardID.MotherBoardID.GetMotherBoardID.Trim.ToString) = MID Then
                    InTrial = False
                    FullVersion = True
                    Dim rkey2 As RegistryKey
                    rkey2 = Registry.LocalMachine.OpenSubKey("Software", True)
                    rkey2 = rkey2.CreateSubKey(RegSubKeyName)
                    ' A valid registration clears any stored lock, so later loads are not blocked.
                    rkey2.SetValue("Enable", "")
                    rkey2.Close()
                End If
            End If
        End If

        If FullVersion = True Then
            Form1.Show()
            Me.Close()
        End If

    End Sub

    Private Sub exitbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exitbutton.Click
        Me.Close()
    End Sub

    Private Sub buybutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buybutton.Click
        System.Diagnostics.Process.Start(BuyNowURL)
    End Sub

    Private Sub unlockbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles unlockbutton.Click
        Dim Regestration As New register
        Me.Hide()
        Regestration.ShowDialog()
    End Sub

    Private Sub unregbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles unregbutton.Click
        ' LoadProgramUnreg closes this form after opening Form1 or Tip.
        Me.Hide()
        LoadProgramUnreg(UsedTrialDays)
    End Sub

    Private Sub About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles About.Click
        Dim AboutForm As New ToonIt.About
        AboutForm.ShowDialog()
    End Sub
End Class
