Namespace CommChk
Partial Class FormDlgAbout
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer = Nothing

    Private labelCopyright As System.Windows.Forms.Label
    Private labelInfo2 As System.Windows.Forms.Label
    Private WithEvents linkWebsite As System.Windows.Forms.LinkLabel
    Private label6 As System.Windows.Forms.Label
    Private labelCompany As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private label1 As System.Windows.Forms.Label
    Private buttonOk As System.Windows.Forms.Button
    Private labelLine As System.Windows.Forms.Label
    Private labelVersion As System.Windows.Forms.Label
    Private labelProduct As System.Windows.Forms.Label
    Private pictureAppIcon As System.Windows.Forms.PictureBox
    Private label4 As System.Windows.Forms.Label
    Private labelLanguage As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private labelEdition As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private labelInfo1 As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    Private Sub InitializeComponent()
        Me.labelCopyright = New System.Windows.Forms.Label()
        Me.labelInfo2 = New System.Windows.Forms.Label()
        Me.linkWebsite = New System.Windows.Forms.LinkLabel()
        Me.label6 = New System.Windows.Forms.Label()
        Me.labelCompany = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.buttonOk = New System.Windows.Forms.Button()
        Me.labelLine = New System.Windows.Forms.Label()
        Me.labelVersion = New System.Windows.Forms.Label()
        Me.labelProduct = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.labelLanguage = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.labelEdition = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.labelInfo1 = New System.Windows.Forms.Label()
        Me.pictureAppIcon = New System.Windows.Forms.PictureBox()
        CType(Me.pictureAppIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelCopyright
        '
        Me.labelCopyright.Location = New System.Drawing.Point(22, 160)
        Me.labelCopyright.Name = "labelCopyright"
        Me.labelCopyright.Size = New System.Drawing.Size(370, 15)
        Me.labelCopyright.TabIndex = 12
        Me.labelCopyright.Text = "Copyright"
        Me.labelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labelInfo2
        '
        Me.labelInfo2.Location = New System.Drawing.Point(22, 210)
        Me.labelInfo2.Name = "labelInfo2"
        Me.labelInfo2.Size = New System.Drawing.Size(370, 15)
        Me.labelInfo2.TabIndex = 14
        Me.labelInfo2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'linkWebsite
        '
        Me.linkWebsite.Location = New System.Drawing.Point(150, 125)
        Me.linkWebsite.Name = "linkWebsite"
        Me.linkWebsite.Size = New System.Drawing.Size(240, 19)
        Me.linkWebsite.TabIndex = 11
        Me.linkWebsite.TabStop = True
        Me.linkWebsite.Text = "http://www.vendor.example/"
        Me.linkWebsite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.linkWebsite.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(25, 125)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(120, 19)
        Me.label6.TabIndex = 10
        Me.label6.Text = "Website :"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelCompany
        '
        Me.labelCompany.Location = New System.Drawing.Point(150, 105)
        Me.labelCompany.Name = "labelCompany"
        Me.labelCompany.Size = New System.Drawing.Size(240, 19)
        Me.labelCompany.TabIndex = 9
        Me.labelCompany.Text = "Company"
        Me.labelCompany.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(75, 65)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(70, 19)
        Me.label3.TabIndex = 4
        Me.label3.Text = "Version :"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(75, 25)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(70, 19)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Product :"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'buttonOk
        '
        Me.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.buttonOk.Location = New System.Drawing.Point(300, 255)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(90, 23)
        Me.buttonOk.TabIndex = 16
        Me.buttonOk.Text = "OK"
        '
        'labelLine
        '
        Me.labelLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labelLine.Location = New System.Drawing.Point(11, 240)
        Me.labelLine.Name = "labelLine"
        Me.labelLine.Size = New System.Drawing.Size(392, 2)
        Me.labelLine.TabIndex = 15
        '
        'labelVersion
        '
        Me.labelVersion.Location = New System.Drawing.Point(150, 65)
        Me.labelVersion.Name = "labelVersion"
        Me.labelVersion.Size = New System.Drawing.Size(240, 19)
        Me.labelVersion.TabIndex = 5
        Me.labelVersion.Text = "0.00"
        Me.labelVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelProduct
        '
        Me.labelProduct.Location = New System.Drawing.Point(150, 25)
        Me.labelProduct.Name = "labelProduct"
        Me.labelProduct.Size = New System.Drawing.Size(240, 19)
        Me.labelProduct.TabIndex = 1
        Me.labelProduct.Text = "Product"
        Me.labelProduct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(25, 85)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(120, 19)
        Me.label4.TabIndex = 6
        Me.label4.Text = "Language :"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelLanguage
        '
        Me.labelLanguage.Location = New System.Drawing.Point(150, 85)
        Me.labelLanguage.Name = "labelLanguage"
        Me.labelLanguage.Size = New System.Drawing.Size(240, 19)
        Me.labelLanguage.TabIndex = 7
        Me.labelLanguage.Text = "Visual Basic 2005"
        Me.labelLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(75, 45)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(70, 19)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Edition :"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelEdition
        '
        Me.labelEdition.Location = New System.Drawing.Point(150, 45)
        Me.labelEdition.Name = "labelEdition"
        Me.labelEdition.Size = New System.Drawing.Size(240, 19)
        Me.labelEdition.TabIndex = 3
        Me.labelEdition.Text = "Edition"
        Me.labelEdition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(25, 105)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(120, 19)
        Me.label5.TabIndex = 8
        Me.label5.Text = "Company :"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelInfo1
        '
        Me.labelInfo1.Location = New System.Drawing.Point(22, 192)
        Me.labelInfo1.Name = "labelInfo1"
        Me.labelInfo1.Size = New System.Drawing.Size(370, 15)
        Me.labelInfo1.TabIndex = 13
        Me.labelInfo1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pictureAppIcon
        '
        Me.pictureAppIcon.Location = New System.Drawing.Point(35, 25)
        Me.pictureAppIcon.Name = "pictureAppIcon"
        Me.pictureAppIcon.Size = New System.Drawing.Size(32, 32)
        Me.pictureAppIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureAppIcon.TabIndex = 30
        Me.pictureAppIcon.TabStop = False
        '
        'FormDlgAbout
        '
        Me.AcceptButton = Me.buttonOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(414, 298)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelCopyright)
        Me.Controls.Add(Me.labelInfo2)
        Me.Controls.Add(Me.linkWebsite)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.labelCompany)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.labelLine)
        Me.Controls.Add(Me.labelVersion)
        Me.Controls.Add(Me.labelProduct)
        Me.Controls.Add(Me.pictureAppIcon)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.labelLanguage)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.labelEdition)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.labelInfo1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormDlgAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        CType(Me.pictureAppIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
