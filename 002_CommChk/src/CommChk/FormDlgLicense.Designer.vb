Namespace CommChk
Partial Class FormDlgLicense
    Inherits System.Windows.Forms.Form

    Private WithEvents buttonExit As System.Windows.Forms.Button
    Private WithEvents buttonTry As System.Windows.Forms.Button
    Private WithEvents buttonRegister As System.Windows.Forms.Button
    Private WithEvents textLicenseKey As System.Windows.Forms.TextBox
    Private label1 As System.Windows.Forms.Label
    Private textInfo As System.Windows.Forms.TextBox
    Private label2 As System.Windows.Forms.Label
    Private panel1 As System.Windows.Forms.Panel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
    Me.label1 = New System.Windows.Forms.Label
    Me.textLicenseKey = New System.Windows.Forms.TextBox
    Me.buttonRegister = New System.Windows.Forms.Button
    Me.buttonTry = New System.Windows.Forms.Button
    Me.textInfo = New System.Windows.Forms.TextBox
    Me.label2 = New System.Windows.Forms.Label
    Me.panel1 = New System.Windows.Forms.Panel
    Me.buttonExit = New System.Windows.Forms.Button
    Me.panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'label1
    '
    Me.label1.Location = New System.Drawing.Point(20, 194)
    Me.label1.Name = "label1"
    Me.label1.Size = New System.Drawing.Size(80, 20)
    Me.label1.TabIndex = 1
    Me.label1.Text = "License Key"
    Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'textLicenseKey
    '
    Me.textLicenseKey.Location = New System.Drawing.Point(100, 195)
    Me.textLicenseKey.Name = "textLicenseKey"
    Me.textLicenseKey.Size = New System.Drawing.Size(475, 19)
    Me.textLicenseKey.TabIndex = 2
    Me.textLicenseKey.Text = ""
    '
    'buttonRegister
    '
    Me.buttonRegister.DialogResult = System.Windows.Forms.DialogResult.Yes
    Me.buttonRegister.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.buttonRegister.Location = New System.Drawing.Point(285, 250)
    Me.buttonRegister.Name = "buttonRegister"
    Me.buttonRegister.Size = New System.Drawing.Size(90, 23)
    Me.buttonRegister.TabIndex = 4
    Me.buttonRegister.Text = "Register"
    '
    'buttonTry
    '
    Me.buttonTry.DialogResult = System.Windows.Forms.DialogResult.No
    Me.buttonTry.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.buttonTry.Location = New System.Drawing.Point(385, 250)
    Me.buttonTry.Name = "buttonTry"
    Me.buttonTry.Size = New System.Drawing.Size(90, 23)
    Me.buttonTry.TabIndex = 5
    Me.buttonTry.Text = "Try"
    '
    'textInfo
    '
    Me.textInfo.BackColor = System.Drawing.SystemColors.Window
    Me.textInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.textInfo.Location = New System.Drawing.Point(10, 10)
    Me.textInfo.Multiline = True
    Me.textInfo.Name = "textInfo"
    Me.textInfo.ReadOnly = True
    Me.textInfo.Size = New System.Drawing.Size(533, 133)
    Me.textInfo.TabIndex = 0
    Me.textInfo.TabStop = False
    Me.textInfo.Text = ""
    '
    'label2
    '
    Me.label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.label2.Location = New System.Drawing.Point(20, 230)
    Me.label2.Name = "label2"
    Me.label2.Size = New System.Drawing.Size(555, 2)
    Me.label2.TabIndex = 3
    '
    'panel1
    '
    Me.panel1.BackColor = System.Drawing.SystemColors.Window
    Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.textInfo})
    Me.panel1.Location = New System.Drawing.Point(20, 20)
    Me.panel1.Name = "panel1"
    Me.panel1.Size = New System.Drawing.Size(555, 155)
    Me.panel1.TabIndex = 0
    '
    'buttonExit
    '
    Me.buttonExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.buttonExit.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.buttonExit.Location = New System.Drawing.Point(485, 250)
    Me.buttonExit.Name = "buttonExit"
    Me.buttonExit.Size = New System.Drawing.Size(90, 23)
    Me.buttonExit.TabIndex = 6
    Me.buttonExit.Text = "Exit"
    '
    'FormDlgLicense
    '
    Me.AcceptButton = Me.buttonTry
    Me.AutoScale = False
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
    Me.CancelButton = Me.buttonExit
    Me.ClientSize = New System.Drawing.Size(594, 290)
    Me.ControlBox = False
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.buttonExit, Me.panel1, Me.label2, Me.buttonTry, Me.buttonRegister, Me.textLicenseKey, Me.label1})
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Name = "FormDlgLicense"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Software Information"
    Me.panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
End Namespace
