<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Save
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Save))
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboWMVProfiles = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optoutputwmv9 = New System.Windows.Forms.RadioButton
        Me.optoutputwmv8 = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.codecList = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.AxVideoEdit1 = New AxVIDEOEDITLib.AxVideoEdit
        Me.GroupBox1.SuspendLayout()
        CType(Me.AxVideoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(5, 135)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 76
        Me.Label5.Text = "WMV 9 Profiles:"
        '
        'cboWMVProfiles
        '
        Me.cboWMVProfiles.Enabled = False
        Me.cboWMVProfiles.FormattingEnabled = True
        Me.cboWMVProfiles.Location = New System.Drawing.Point(90, 132)
        Me.cboWMVProfiles.Name = "cboWMVProfiles"
        Me.cboWMVProfiles.Size = New System.Drawing.Size(376, 21)
        Me.cboWMVProfiles.TabIndex = 75
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optoutputwmv9)
        Me.GroupBox1.Controls.Add(Me.optoutputwmv8)
        Me.GroupBox1.Location = New System.Drawing.Point(90, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(154, 54)
        Me.GroupBox1.TabIndex = 74
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Format"
        '
        'optoutputwmv9
        '
        Me.optoutputwmv9.AutoSize = True
        Me.optoutputwmv9.Location = New System.Drawing.Point(86, 21)
        Me.optoutputwmv9.Name = "optoutputwmv9"
        Me.optoutputwmv9.Size = New System.Drawing.Size(61, 17)
        Me.optoutputwmv9.TabIndex = 2
        Me.optoutputwmv9.Text = "WMV 9"
        Me.optoutputwmv9.UseVisualStyleBackColor = True
        '
        'optoutputwmv8
        '
        Me.optoutputwmv8.AutoSize = True
        Me.optoutputwmv8.Checked = True
        Me.optoutputwmv8.Location = New System.Drawing.Point(7, 21)
        Me.optoutputwmv8.Name = "optoutputwmv8"
        Me.optoutputwmv8.Size = New System.Drawing.Size(61, 17)
        Me.optoutputwmv8.TabIndex = 0
        Me.optoutputwmv8.TabStop = True
        Me.optoutputwmv8.Text = "WMV 8"
        Me.optoutputwmv8.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(5, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 73
        Me.Label4.Text = "WMV 8 Profiles:"
        '
        'codecList
        '
        Me.codecList.FormattingEnabled = True
        Me.codecList.Location = New System.Drawing.Point(90, 99)
        Me.codecList.Name = "codecList"
        Me.codecList.Size = New System.Drawing.Size(376, 21)
        Me.codecList.TabIndex = 72
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(90, 204)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 77
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(90, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(275, 20)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Choose a Windows Media Profile."
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(90, 166)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(376, 23)
        Me.ProgressBar1.TabIndex = 80
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(216, 204)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 81
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'AxVideoEdit1
        '
        Me.AxVideoEdit1.Enabled = True
        Me.AxVideoEdit1.Location = New System.Drawing.Point(289, 38)
        Me.AxVideoEdit1.Name = "AxVideoEdit1"
        Me.AxVideoEdit1.OcxState = CType(resources.GetObject("AxVideoEdit1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxVideoEdit1.Size = New System.Drawing.Size(25, 22)
        Me.AxVideoEdit1.TabIndex = 82
        Me.AxVideoEdit1.Visible = False
        '
        'Save
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(476, 239)
        Me.Controls.Add(Me.AxVideoEdit1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cboWMVProfiles)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.codecList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Save"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ToonIt Media Software – Save Dialog"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.AxVideoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboWMVProfiles As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optoutputwmv9 As System.Windows.Forms.RadioButton
    Friend WithEvents optoutputwmv8 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents codecList As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents AxVideoEdit1 As AxVIDEOEDITLib.AxVideoEdit
End Class
