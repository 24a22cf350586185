Imports Microsoft.Win32

''' <summary>
''' Unlock ToonIt: takes a name and its serial, which must be the first 16 characters of the
''' encrypted name (the rule that the trial window's load checks at every start), and stores the registration.
''' </summary>
Public Class register

    ''' <summary>
    ''' Key for the registration values; Trial.DecryptU and EncryptU read it from a new instance.
    ''' </summary>
    Public skey As New ToonIt.Encryption.Data("YOUR-REGISTRATION-KEY")
    Private registered As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim serial As String = txtSerial.Text.Replace("-", "").Replace(" ", "")
        If txtName.Text = "" OrElse serial <> Trial.EncryptU(txtName.Text).Remove(16) Then
            MsgBox("The registration is not valid. Check the name and the serial number.", MsgBoxStyle.Exclamation, "Unlock ToonIt")
            Exit Sub
        End If

        Dim rkey As RegistryKey
        rkey = Registry.LocalMachine.OpenSubKey("Software", True)
        rkey = rkey.CreateSubKey(Trial.RegSubKeyName)
        rkey.SetValue("USERID", Trial.EncryptU(txtName.Text))
        rkey.SetValue("LOCALPATH", Trial.EncryptU(serial))
        rkey.SetValue("CompID", Trial.EncryptU(HardwareMotherboardID.nsMotherBoardID.MotherBoardID.GetMotherBoardID.Trim.ToString))
        rkey.Close()

        Trial.FullVersion = True
        Trial.InTrial = False
        registered = True
        Me.Close()
        Trial.LoadProgramReg(txtName.Text, serial)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unlock ToonIt hid the trial window, so without a registration it is shown again.
    ''' </summary>
    Private Sub register_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not registered Then
            Trial.Show()
        End If
    End Sub
End Class
