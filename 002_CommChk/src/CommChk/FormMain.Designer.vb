Namespace CommChk

    Partial Class FormMain
        '
        ' Windows フォーム デザイナで必要です。
        '
        Private components As System.ComponentModel.Container
        '
        ' フォーム リソース クリーンアップ
        '
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        '
        ' Windows フォーム デザイナでは、この手続きが必要です。
        ' この手続きのコードは、フォームデザイナを使用して変更できます。 
        ' 手動による変更は、行わないでください。
        '
        Private WithEvents comboModeW As System.Windows.Forms.ComboBox
        Private WithEvents comboModeR As System.Windows.Forms.ComboBox
        Private WithEvents menuHelpUpdateCheck As System.Windows.Forms.MenuItem
        Private WithEvents menuHelpWebsite As System.Windows.Forms.MenuItem
        Private WithEvents buttonUpdateR As System.Windows.Forms.Button
        Private WithEvents checkAutoUpdateR As System.Windows.Forms.CheckBox
        Private WithEvents menuFileSaveR As System.Windows.Forms.MenuItem
        Private WithEvents menuFileSaveW As System.Windows.Forms.MenuItem
        Private WithEvents menuFileOpenR As System.Windows.Forms.MenuItem
        Private WithEvents menuFileOpenW As System.Windows.Forms.MenuItem
        Private WithEvents buttonFormatR As System.Windows.Forms.Button
        Private WithEvents buttonWrite As System.Windows.Forms.Button
        Private WithEvents comboCondition As System.Windows.Forms.ComboBox
        Private WithEvents checkContinuous As System.Windows.Forms.CheckBox
        Private WithEvents buttonFormatW As System.Windows.Forms.Button
        Private WithEvents textDataR As System.Windows.Forms.TextBox
        Private WithEvents buttonClearR As System.Windows.Forms.Button
        Private WithEvents buttonClearW As System.Windows.Forms.Button
        Private WithEvents textDataW As System.Windows.Forms.TextBox
        Private WithEvents menuFileExit As System.Windows.Forms.MenuItem
        Private WithEvents checkDtr As System.Windows.Forms.CheckBox
        Private WithEvents menuHelpReadme As System.Windows.Forms.MenuItem
        Private WithEvents menuHelpAbout As System.Windows.Forms.MenuItem
        Private WithEvents comboPort As System.Windows.Forms.ComboBox
        Private WithEvents checkConnect As System.Windows.Forms.CheckBox
        Private WithEvents checkRts As System.Windows.Forms.CheckBox
        '
        ' コントロール
        '
        Private label1 As System.Windows.Forms.Label
        Private label2 As System.Windows.Forms.Label
        Private label3 As System.Windows.Forms.Label
        Private label4 As System.Windows.Forms.Label
        Private label5 As System.Windows.Forms.Label
        Private label6 As System.Windows.Forms.Label
        Private panel1 As System.Windows.Forms.Panel
        Private panel2 As System.Windows.Forms.Panel
        Private panel3 As System.Windows.Forms.Panel
        Private menuFile As System.Windows.Forms.MenuItem
        Private menuHelp As System.Windows.Forms.MenuItem
        Private comboBaudRate As System.Windows.Forms.ComboBox
        Private comboDataBits As System.Windows.Forms.ComboBox
        Private comboParity As System.Windows.Forms.ComboBox
        Private comboStopBits As System.Windows.Forms.ComboBox
        Private comboHandShake As System.Windows.Forms.ComboBox
        Private labelSection3 As System.Windows.Forms.Label
        Private labelSection4 As System.Windows.Forms.Label
        Private labelLine1 As System.Windows.Forms.Label
        Private labelSection2 As System.Windows.Forms.Label
        Private labelLine2 As System.Windows.Forms.Label
        Private labelSection1 As System.Windows.Forms.Label
        Private labelSection5 As System.Windows.Forms.Label
        Private comboMin As System.Windows.Forms.ComboBox
        Private comboMax As System.Windows.Forms.ComboBox
        Private mainMenu As System.Windows.Forms.MainMenu
        Private label7 As System.Windows.Forms.Label
        Private label9 As System.Windows.Forms.Label
        Private labelCts As System.Windows.Forms.Label
        Private labelDsr As System.Windows.Forms.Label
        Private comboDelimiter As System.Windows.Forms.ComboBox
        Private comboTimeOut As System.Windows.Forms.ComboBox
        Private labelBytesR As System.Windows.Forms.Label
        Private labelBytesW As System.Windows.Forms.Label
        Private comboThread As System.Windows.Forms.ComboBox
        Private label8 As System.Windows.Forms.Label
        Private label10 As System.Windows.Forms.Label
        Private label12 As System.Windows.Forms.Label
        Private label11 As System.Windows.Forms.Label
        Private label13 As System.Windows.Forms.Label
        Private label14 As System.Windows.Forms.Label
        Private label15 As System.Windows.Forms.Label
        Private label16 As System.Windows.Forms.Label
        Private menuLine1 As System.Windows.Forms.MenuItem
        Private menuLine2 As System.Windows.Forms.MenuItem

        Private Sub InitializeComponent()
            Dim res As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormMain))

            Me.comboPort = New System.Windows.Forms.ComboBox()
            Me.label1 = New System.Windows.Forms.Label()
            Me.comboBaudRate = New System.Windows.Forms.ComboBox()
            Me.label2 = New System.Windows.Forms.Label()
            Me.label3 = New System.Windows.Forms.Label()
            Me.comboDataBits = New System.Windows.Forms.ComboBox()
            Me.label4 = New System.Windows.Forms.Label()
            Me.label5 = New System.Windows.Forms.Label()
            Me.label6 = New System.Windows.Forms.Label()
            Me.comboParity = New System.Windows.Forms.ComboBox()
            Me.comboStopBits = New System.Windows.Forms.ComboBox()
            Me.comboHandShake = New System.Windows.Forms.ComboBox()
            Me.labelCts = New System.Windows.Forms.Label()
            Me.checkRts = New System.Windows.Forms.CheckBox()
            Me.checkConnect = New System.Windows.Forms.CheckBox()
            Me.labelDsr = New System.Windows.Forms.Label()
            Me.checkDtr = New System.Windows.Forms.CheckBox()
            Me.comboModeW = New System.Windows.Forms.ComboBox()
            Me.comboModeR = New System.Windows.Forms.ComboBox()
            Me.comboDelimiter = New System.Windows.Forms.ComboBox()
            Me.labelSection3 = New System.Windows.Forms.Label()
            Me.textDataW = New System.Windows.Forms.TextBox()
            Me.buttonClearW = New System.Windows.Forms.Button()
            Me.buttonWrite = New System.Windows.Forms.Button()
            Me.buttonClearR = New System.Windows.Forms.Button()
            Me.textDataR = New System.Windows.Forms.TextBox()
            Me.mainMenu = New System.Windows.Forms.MainMenu()
            Me.menuFile = New System.Windows.Forms.MenuItem()
            Me.menuFileOpenW = New System.Windows.Forms.MenuItem()
            Me.menuFileSaveW = New System.Windows.Forms.MenuItem()
            Me.menuLine1 = New System.Windows.Forms.MenuItem()
            Me.menuFileOpenR = New System.Windows.Forms.MenuItem()
            Me.menuFileSaveR = New System.Windows.Forms.MenuItem()
            Me.menuLine2 = New System.Windows.Forms.MenuItem()
            Me.menuFileExit = New System.Windows.Forms.MenuItem()
            Me.menuHelp = New System.Windows.Forms.MenuItem()
            Me.menuHelpReadme = New System.Windows.Forms.MenuItem()
            Me.menuHelpUpdateCheck = New System.Windows.Forms.MenuItem()
            Me.menuHelpWebsite = New System.Windows.Forms.MenuItem()
            Me.menuHelpAbout = New System.Windows.Forms.MenuItem()
            Me.labelSection4 = New System.Windows.Forms.Label()
            Me.buttonFormatW = New System.Windows.Forms.Button()
            Me.labelLine1 = New System.Windows.Forms.Label()
            Me.panel1 = New System.Windows.Forms.Panel()
            Me.labelLine2 = New System.Windows.Forms.Label()
            Me.label7 = New System.Windows.Forms.Label()
            Me.labelSection1 = New System.Windows.Forms.Label()
            Me.labelSection2 = New System.Windows.Forms.Label()
            Me.comboTimeOut = New System.Windows.Forms.ComboBox()
            Me.label8 = New System.Windows.Forms.Label()
            Me.comboThread = New System.Windows.Forms.ComboBox()
            Me.label10 = New System.Windows.Forms.Label()
            Me.panel2 = New System.Windows.Forms.Panel()
            Me.buttonUpdateR = New System.Windows.Forms.Button()
            Me.labelBytesR = New System.Windows.Forms.Label()
            Me.checkAutoUpdateR = New System.Windows.Forms.CheckBox()
            Me.buttonFormatR = New System.Windows.Forms.Button()
            Me.label9 = New System.Windows.Forms.Label()
            Me.label12 = New System.Windows.Forms.Label()
            Me.labelBytesW = New System.Windows.Forms.Label()
            Me.label11 = New System.Windows.Forms.Label()
            Me.label13 = New System.Windows.Forms.Label()
            Me.panel3 = New System.Windows.Forms.Panel()
            Me.checkContinuous = New System.Windows.Forms.CheckBox()
            Me.labelSection5 = New System.Windows.Forms.Label()
            Me.label14 = New System.Windows.Forms.Label()
            Me.label15 = New System.Windows.Forms.Label()
            Me.comboMin = New System.Windows.Forms.ComboBox()
            Me.comboMax = New System.Windows.Forms.ComboBox()
            Me.label16 = New System.Windows.Forms.Label()
            Me.comboCondition = New System.Windows.Forms.ComboBox()
            Me.panel1.SuspendLayout()
            Me.panel2.SuspendLayout()
            Me.panel3.SuspendLayout()
            Me.SuspendLayout()
            '
            'comboPort
            '
            Me.comboPort.BackColor = System.Drawing.SystemColors.Window
            Me.comboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboPort.Location = New System.Drawing.Point(80, 100)
            Me.comboPort.Name = "comboPort"
            Me.comboPort.Size = New System.Drawing.Size(77, 20)
            Me.comboPort.TabIndex = 4
            '
            'label1
            '
            Me.label1.Location = New System.Drawing.Point(15, 100)
            Me.label1.Name = "label1"
            Me.label1.Size = New System.Drawing.Size(65, 20)
            Me.label1.TabIndex = 3
            Me.label1.Text = "Port"
            Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'comboBaudRate
            '
            Me.comboBaudRate.BackColor = System.Drawing.SystemColors.Window
            Me.comboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboBaudRate.Location = New System.Drawing.Point(80, 125)
            Me.comboBaudRate.Name = "comboBaudRate"
            Me.comboBaudRate.Size = New System.Drawing.Size(77, 20)
            Me.comboBaudRate.TabIndex = 6
            '
            'label2
            '
            Me.label2.Location = New System.Drawing.Point(15, 125)
            Me.label2.Name = "label2"
            Me.label2.Size = New System.Drawing.Size(65, 20)
            Me.label2.TabIndex = 5
            Me.label2.Text = "Baud Rate"
            Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'label3
            '
            Me.label3.Location = New System.Drawing.Point(15, 150)
            Me.label3.Name = "label3"
            Me.label3.Size = New System.Drawing.Size(65, 20)
            Me.label3.TabIndex = 7
            Me.label3.Text = "Data Bits"
            Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'comboDataBits
            '
            Me.comboDataBits.BackColor = System.Drawing.SystemColors.Window
            Me.comboDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboDataBits.Location = New System.Drawing.Point(80, 150)
            Me.comboDataBits.Name = "comboDataBits"
            Me.comboDataBits.Size = New System.Drawing.Size(77, 20)
            Me.comboDataBits.TabIndex = 8
            '
            'label4
            '
            Me.label4.Location = New System.Drawing.Point(15, 175)
            Me.label4.Name = "label4"
            Me.label4.Size = New System.Drawing.Size(65, 20)
            Me.label4.TabIndex = 9
            Me.label4.Text = "Parity"
            Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'label5
            '
            Me.label5.Location = New System.Drawing.Point(15, 200)
            Me.label5.Name = "label5"
            Me.label5.Size = New System.Drawing.Size(65, 20)
            Me.label5.TabIndex = 11
            Me.label5.Text = "Stop Bits"
            Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'label6
            '
            Me.label6.Location = New System.Drawing.Point(15, 225)
            Me.label6.Name = "label6"
            Me.label6.Size = New System.Drawing.Size(65, 20)
            Me.label6.TabIndex = 13
            Me.label6.Text = "Handshake"
            Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'comboParity
            '
            Me.comboParity.BackColor = System.Drawing.SystemColors.Window
            Me.comboParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboParity.Location = New System.Drawing.Point(80, 175)
            Me.comboParity.Name = "comboParity"
            Me.comboParity.Size = New System.Drawing.Size(77, 20)
            Me.comboParity.TabIndex = 10
            '
            'comboStopBits
            '
            Me.comboStopBits.BackColor = System.Drawing.SystemColors.Window
            Me.comboStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboStopBits.Location = New System.Drawing.Point(80, 200)
            Me.comboStopBits.Name = "comboStopBits"
            Me.comboStopBits.Size = New System.Drawing.Size(77, 20)
            Me.comboStopBits.TabIndex = 12
            '
            'comboHandShake
            '
            Me.comboHandShake.BackColor = System.Drawing.SystemColors.Window
            Me.comboHandShake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboHandShake.Location = New System.Drawing.Point(80, 225)
            Me.comboHandShake.Name = "comboHandShake"
            Me.comboHandShake.Size = New System.Drawing.Size(77, 20)
            Me.comboHandShake.TabIndex = 14
            '
            'labelCts
            '
            Me.labelCts.BackColor = System.Drawing.SystemColors.Window
            Me.labelCts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelCts.Location = New System.Drawing.Point(91, 365)
            Me.labelCts.Name = "labelCts"
            Me.labelCts.Size = New System.Drawing.Size(66, 20)
            Me.labelCts.TabIndex = 22
            Me.labelCts.Text = "----"
            Me.labelCts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'checkRts
            '
            Me.checkRts.Appearance = System.Windows.Forms.Appearance.Button
            Me.checkRts.Enabled = False
            Me.checkRts.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.checkRts.Location = New System.Drawing.Point(15, 364)
            Me.checkRts.Name = "checkRts"
            Me.checkRts.Size = New System.Drawing.Size(66, 23)
            Me.checkRts.TabIndex = 21
            Me.checkRts.Text = "RTS"
            Me.checkRts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'checkConnect
            '
            Me.checkConnect.Appearance = System.Windows.Forms.Appearance.Button
            Me.checkConnect.Enabled = False
            Me.checkConnect.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.checkConnect.Location = New System.Drawing.Point(15, 15)
            Me.checkConnect.Name = "checkConnect"
            Me.checkConnect.Size = New System.Drawing.Size(142, 23)
            Me.checkConnect.TabIndex = 0
            Me.checkConnect.Text = "Connect"
            Me.checkConnect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'labelDsr
            '
            Me.labelDsr.BackColor = System.Drawing.SystemColors.Window
            Me.labelDsr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelDsr.Location = New System.Drawing.Point(91, 395)
            Me.labelDsr.Name = "labelDsr"
            Me.labelDsr.Size = New System.Drawing.Size(66, 20)
            Me.labelDsr.TabIndex = 24
            Me.labelDsr.Text = "----"
            Me.labelDsr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'checkDtr
            '
            Me.checkDtr.Appearance = System.Windows.Forms.Appearance.Button
            Me.checkDtr.Enabled = False
            Me.checkDtr.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.checkDtr.Location = New System.Drawing.Point(15, 394)
            Me.checkDtr.Name = "checkDtr"
            Me.checkDtr.Size = New System.Drawing.Size(66, 23)
            Me.checkDtr.TabIndex = 23
            Me.checkDtr.Text = "DTR"
            Me.checkDtr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'comboModeW
            '
            Me.comboModeW.BackColor = System.Drawing.SystemColors.Window
            Me.comboModeW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboModeW.Location = New System.Drawing.Point(55, 47)
            Me.comboModeW.Name = "comboModeW"
            Me.comboModeW.Size = New System.Drawing.Size(150, 20)
            Me.comboModeW.TabIndex = 2
            '
            'comboModeR
            '
            Me.comboModeR.BackColor = System.Drawing.SystemColors.Window
            Me.comboModeR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboModeR.Location = New System.Drawing.Point(55, 330)
            Me.comboModeR.Name = "comboModeR"
            Me.comboModeR.Size = New System.Drawing.Size(150, 20)
            Me.comboModeR.TabIndex = 13
            '
            'comboDelimiter
            '
            Me.comboDelimiter.BackColor = System.Drawing.SystemColors.Window
            Me.comboDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboDelimiter.Location = New System.Drawing.Point(70, 228)
            Me.comboDelimiter.Name = "comboDelimiter"
            Me.comboDelimiter.Size = New System.Drawing.Size(75, 20)
            Me.comboDelimiter.TabIndex = 7
            '
            'labelSection3
            '
            Me.labelSection3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelSection3.Location = New System.Drawing.Point(16, 15)
            Me.labelSection3.Name = "labelSection3"
            Me.labelSection3.Size = New System.Drawing.Size(365, 22)
            Me.labelSection3.TabIndex = 0
            Me.labelSection3.Text = "Send Data"
            Me.labelSection3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'textDataW
            '
            Me.textDataW.BackColor = System.Drawing.SystemColors.Window
            Me.textDataW.Location = New System.Drawing.Point(16, 75)
            Me.textDataW.MaxLength = 2147483647
            Me.textDataW.Multiline = True
            Me.textDataW.Name = "textDataW"
            Me.textDataW.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.textDataW.Size = New System.Drawing.Size(365, 145)
            Me.textDataW.TabIndex = 5
            Me.textDataW.Text = ""
            Me.textDataW.WordWrap = False
            '
            'buttonClearW
            '
            Me.buttonClearW.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.buttonClearW.Location = New System.Drawing.Point(321, 46)
            Me.buttonClearW.Name = "buttonClearW"
            Me.buttonClearW.Size = New System.Drawing.Size(60, 23)
            Me.buttonClearW.TabIndex = 4
            Me.buttonClearW.Text = "Clear"
            '
            'buttonWrite
            '
            Me.buttonWrite.Enabled = False
            Me.buttonWrite.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.buttonWrite.Location = New System.Drawing.Point(16, 260)
            Me.buttonWrite.Name = "buttonWrite"
            Me.buttonWrite.Size = New System.Drawing.Size(365, 23)
            Me.buttonWrite.TabIndex = 10
            Me.buttonWrite.Text = "Send"
            '
            'buttonClearR
            '
            Me.buttonClearR.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.buttonClearR.Location = New System.Drawing.Point(321, 329)
            Me.buttonClearR.Name = "buttonClearR"
            Me.buttonClearR.Size = New System.Drawing.Size(60, 23)
            Me.buttonClearR.TabIndex = 15
            Me.buttonClearR.Text = "Clear"
            '
            'textDataR
            '
            Me.textDataR.BackColor = System.Drawing.SystemColors.Window
            Me.textDataR.Location = New System.Drawing.Point(16, 358)
            Me.textDataR.MaxLength = 2147483647
            Me.textDataR.Multiline = True
            Me.textDataR.Name = "textDataR"
            Me.textDataR.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.textDataR.Size = New System.Drawing.Size(365, 145)
            Me.textDataR.TabIndex = 16
            Me.textDataR.Text = ""
            Me.textDataR.WordWrap = False
            '
            'mainMenu
            '
            Me.mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuFile, Me.menuHelp})
            '
            'menuFile
            '
            Me.menuFile.Index = 0
            Me.menuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuFileOpenW, Me.menuFileSaveW, Me.menuLine1, Me.menuFileOpenR, Me.menuFileSaveR, Me.menuLine2, Me.menuFileExit})
            Me.menuFile.Text = "&File"
            '
            'menuFileOpenW
            '
            Me.menuFileOpenW.Index = 0
            Me.menuFileOpenW.Text = "&Load Send Data"
            '
            'menuFileSaveW
            '
            Me.menuFileSaveW.Index = 1
            Me.menuFileSaveW.Text = "&Save Send Data"
            '
            'menuLine1
            '
            Me.menuLine1.Index = 2
            Me.menuLine1.Text = "-"
            '
            'menuFileOpenR
            '
            Me.menuFileOpenR.Index = 3
            Me.menuFileOpenR.Text = "L&oad Receive Data"
            '
            'menuFileSaveR
            '
            Me.menuFileSaveR.Index = 4
            Me.menuFileSaveR.Text = "S&ave Receive Data"
            '
            'menuLine2
            '
            Me.menuLine2.Index = 5
            Me.menuLine2.Text = "-"
            '
            'menuFileExit
            '
            Me.menuFileExit.Index = 6
            Me.menuFileExit.Text = "E&xit"
            '
            'menuHelp
            '
            Me.menuHelp.Index = 1
            Me.menuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuHelpReadme, Me.menuHelpUpdateCheck, Me.menuHelpWebsite, Me.menuHelpAbout})
            Me.menuHelp.Text = "&Help"
            '
            'menuHelpReadme
            '
            Me.menuHelpReadme.Index = 0
            Me.menuHelpReadme.Text = "&Readme"
            '
            'menuHelpUpdateCheck
            '
            Me.menuHelpUpdateCheck.Index = 1
            Me.menuHelpUpdateCheck.Text = "&Check Latest Release"
            '
            'menuHelpWebsite
            '
            Me.menuHelpWebsite.Index = 2
            Me.menuHelpWebsite.Text = "&Website"
            '
            'menuHelpAbout
            '
            Me.menuHelpAbout.Index = 3
            Me.menuHelpAbout.Text = "&About"
            '
            'labelSection4
            '
            Me.labelSection4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelSection4.Location = New System.Drawing.Point(16, 298)
            Me.labelSection4.Name = "labelSection4"
            Me.labelSection4.Size = New System.Drawing.Size(365, 22)
            Me.labelSection4.TabIndex = 11
            Me.labelSection4.Text = "Receive Data"
            Me.labelSection4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'buttonFormatW
            '
            Me.buttonFormatW.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.buttonFormatW.Location = New System.Drawing.Point(254, 46)
            Me.buttonFormatW.Name = "buttonFormatW"
            Me.buttonFormatW.Size = New System.Drawing.Size(60, 23)
            Me.buttonFormatW.TabIndex = 3
            Me.buttonFormatW.Text = "Format"
            '
            'labelLine1
            '
            Me.labelLine1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelLine1.Location = New System.Drawing.Point(15, 50)
            Me.labelLine1.Name = "labelLine1"
            Me.labelLine1.Size = New System.Drawing.Size(142, 2)
            Me.labelLine1.TabIndex = 1
            Me.labelLine1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'panel1
            '
            Me.panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.checkConnect, Me.labelLine1, Me.label6, Me.labelLine2, Me.comboParity, Me.label7, Me.comboDataBits, Me.comboStopBits, Me.checkRts, Me.checkDtr, Me.comboHandShake, Me.label1, Me.labelCts, Me.labelSection1, Me.labelSection2, Me.labelDsr, Me.label2, Me.label3, Me.comboPort, Me.label4, Me.comboBaudRate, Me.comboTimeOut, Me.label5, Me.label8, Me.comboThread})
            Me.panel1.Location = New System.Drawing.Point(1, 0)
            Me.panel1.Name = "panel1"
            Me.panel1.Size = New System.Drawing.Size(175, 549)
            Me.panel1.TabIndex = 0
            '
            'labelLine2
            '
            Me.labelLine2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelLine2.Location = New System.Drawing.Point(15, 315)
            Me.labelLine2.Name = "labelLine2"
            Me.labelLine2.Size = New System.Drawing.Size(142, 2)
            Me.labelLine2.TabIndex = 19
            Me.labelLine2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'label7
            '
            Me.label7.Location = New System.Drawing.Point(15, 250)
            Me.label7.Name = "label7"
            Me.label7.Size = New System.Drawing.Size(65, 20)
            Me.label7.TabIndex = 15
            Me.label7.Text = "Time Out"
            Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'labelSection1
            '
            Me.labelSection1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelSection1.Location = New System.Drawing.Point(15, 65)
            Me.labelSection1.Name = "labelSection1"
            Me.labelSection1.Size = New System.Drawing.Size(142, 22)
            Me.labelSection1.TabIndex = 2
            Me.labelSection1.Text = "Communication Condition"
            Me.labelSection1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'labelSection2
            '
            Me.labelSection2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelSection2.Location = New System.Drawing.Point(15, 330)
            Me.labelSection2.Name = "labelSection2"
            Me.labelSection2.Size = New System.Drawing.Size(142, 22)
            Me.labelSection2.TabIndex = 20
            Me.labelSection2.Text = "Control / Monitor"
            Me.labelSection2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'comboTimeOut
            '
            Me.comboTimeOut.BackColor = System.Drawing.SystemColors.Window
            Me.comboTimeOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboTimeOut.Location = New System.Drawing.Point(80, 250)
            Me.comboTimeOut.Name = "comboTimeOut"
            Me.comboTimeOut.Size = New System.Drawing.Size(77, 20)
            Me.comboTimeOut.TabIndex = 16
            '
            'label8
            '
            Me.label8.Location = New System.Drawing.Point(15, 283)
            Me.label8.Name = "label8"
            Me.label8.Size = New System.Drawing.Size(65, 20)
            Me.label8.TabIndex = 17
            Me.label8.Text = "Thread"
            Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'comboThread
            '
            Me.comboThread.BackColor = System.Drawing.SystemColors.Window
            Me.comboThread.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboThread.Location = New System.Drawing.Point(80, 283)
            Me.comboThread.Name = "comboThread"
            Me.comboThread.Size = New System.Drawing.Size(77, 20)
            Me.comboThread.TabIndex = 18
            '
            'label10
            '
            Me.label10.Location = New System.Drawing.Point(16, 228)
            Me.label10.Name = "label10"
            Me.label10.Size = New System.Drawing.Size(50, 20)
            Me.label10.TabIndex = 6
            Me.label10.Text = "Delimiter"
            Me.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'panel2
            '
            Me.panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.buttonUpdateR, Me.labelBytesR, Me.checkAutoUpdateR, Me.textDataR, Me.buttonFormatR, Me.buttonClearW, Me.textDataW, Me.buttonFormatW, Me.comboModeW, Me.buttonWrite, Me.comboModeR, Me.buttonClearR, Me.labelSection4, Me.label9, Me.label12, Me.labelBytesW, Me.labelSection3, Me.label11, Me.label13, Me.label10, Me.comboDelimiter})
            Me.panel2.Location = New System.Drawing.Point(177, 0)
            Me.panel2.Name = "panel2"
            Me.panel2.Size = New System.Drawing.Size(399, 549)
            Me.panel2.TabIndex = 1
            '
            'buttonUpdateR
            '
            Me.buttonUpdateR.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.buttonUpdateR.Location = New System.Drawing.Point(122, 510)
            Me.buttonUpdateR.Name = "buttonUpdateR"
            Me.buttonUpdateR.Size = New System.Drawing.Size(60, 23)
            Me.buttonUpdateR.TabIndex = 18
            Me.buttonUpdateR.Text = "Update"
            '
            'labelBytesR
            '
            Me.labelBytesR.BackColor = System.Drawing.SystemColors.Window
            Me.labelBytesR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelBytesR.Location = New System.Drawing.Point(301, 512)
            Me.labelBytesR.Name = "labelBytesR"
            Me.labelBytesR.Size = New System.Drawing.Size(80, 18)
            Me.labelBytesR.TabIndex = 20
            Me.labelBytesR.Text = "0"
            Me.labelBytesR.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'checkAutoUpdateR
            '
            Me.checkAutoUpdateR.Appearance = System.Windows.Forms.Appearance.Button
            Me.checkAutoUpdateR.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.checkAutoUpdateR.Location = New System.Drawing.Point(16, 510)
            Me.checkAutoUpdateR.Name = "checkAutoUpdateR"
            Me.checkAutoUpdateR.Size = New System.Drawing.Size(100, 23)
            Me.checkAutoUpdateR.TabIndex = 17
            Me.checkAutoUpdateR.Text = "Auto Update"
            Me.checkAutoUpdateR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'buttonFormatR
            '
            Me.buttonFormatR.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.buttonFormatR.Location = New System.Drawing.Point(254, 329)
            Me.buttonFormatR.Name = "buttonFormatR"
            Me.buttonFormatR.Size = New System.Drawing.Size(60, 23)
            Me.buttonFormatR.TabIndex = 14
            Me.buttonFormatR.Text = "Format"
            '
            'label9
            '
            Me.label9.Location = New System.Drawing.Point(16, 47)
            Me.label9.Name = "label9"
            Me.label9.Size = New System.Drawing.Size(35, 20)
            Me.label9.TabIndex = 1
            Me.label9.Text = "Mode"
            Me.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'label12
            '
            Me.label12.Location = New System.Drawing.Point(16, 330)
            Me.label12.Name = "label12"
            Me.label12.Size = New System.Drawing.Size(35, 20)
            Me.label12.TabIndex = 12
            Me.label12.Text = "Mode"
            Me.label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'labelBytesW
            '
            Me.labelBytesW.BackColor = System.Drawing.SystemColors.Window
            Me.labelBytesW.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelBytesW.Location = New System.Drawing.Point(301, 229)
            Me.labelBytesW.Name = "labelBytesW"
            Me.labelBytesW.Size = New System.Drawing.Size(80, 18)
            Me.labelBytesW.TabIndex = 9
            Me.labelBytesW.Text = "0"
            Me.labelBytesW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'label11
            '
            Me.label11.Location = New System.Drawing.Point(223, 228)
            Me.label11.Name = "label11"
            Me.label11.Size = New System.Drawing.Size(70, 20)
            Me.label11.TabIndex = 8
            Me.label11.Text = "Data Size"
            Me.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'label13
            '
            Me.label13.Location = New System.Drawing.Point(223, 511)
            Me.label13.Name = "label13"
            Me.label13.Size = New System.Drawing.Size(70, 20)
            Me.label13.TabIndex = 19
            Me.label13.Text = "Data Size"
            Me.label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'panel3
            '
            Me.panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.checkContinuous, Me.labelSection5, Me.label14, Me.label15, Me.comboMin, Me.comboMax, Me.label16, Me.comboCondition})
            Me.panel3.Location = New System.Drawing.Point(577, 0)
            Me.panel3.Name = "panel3"
            Me.panel3.Size = New System.Drawing.Size(175, 549)
            Me.panel3.TabIndex = 2
            '
            'checkContinuous
            '
            Me.checkContinuous.Appearance = System.Windows.Forms.Appearance.Button
            Me.checkContinuous.Enabled = False
            Me.checkContinuous.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.checkContinuous.Location = New System.Drawing.Point(15, 132)
            Me.checkContinuous.Name = "checkContinuous"
            Me.checkContinuous.Size = New System.Drawing.Size(142, 23)
            Me.checkContinuous.TabIndex = 7
            Me.checkContinuous.Text = "Continuous Send"
            Me.checkContinuous.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'labelSection5
            '
            Me.labelSection5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.labelSection5.Location = New System.Drawing.Point(15, 16)
            Me.labelSection5.Name = "labelSection5"
            Me.labelSection5.Size = New System.Drawing.Size(142, 22)
            Me.labelSection5.TabIndex = 0
            Me.labelSection5.Text = "Auto Generation"
            Me.labelSection5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'label14
            '
            Me.label14.Location = New System.Drawing.Point(15, 50)
            Me.label14.Name = "label14"
            Me.label14.Size = New System.Drawing.Size(55, 20)
            Me.label14.TabIndex = 1
            Me.label14.Text = "Minimum"
            Me.label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'label15
            '
            Me.label15.Location = New System.Drawing.Point(15, 75)
            Me.label15.Name = "label15"
            Me.label15.Size = New System.Drawing.Size(55, 20)
            Me.label15.TabIndex = 3
            Me.label15.Text = "Maximum"
            Me.label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'comboMin
            '
            Me.comboMin.BackColor = System.Drawing.SystemColors.Window
            Me.comboMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboMin.Location = New System.Drawing.Point(72, 50)
            Me.comboMin.Name = "comboMin"
            Me.comboMin.Size = New System.Drawing.Size(85, 20)
            Me.comboMin.TabIndex = 2
            '
            'comboMax
            '
            Me.comboMax.BackColor = System.Drawing.SystemColors.Window
            Me.comboMax.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboMax.Location = New System.Drawing.Point(72, 75)
            Me.comboMax.Name = "comboMax"
            Me.comboMax.Size = New System.Drawing.Size(85, 20)
            Me.comboMax.TabIndex = 4
            '
            'label16
            '
            Me.label16.Location = New System.Drawing.Point(15, 100)
            Me.label16.Name = "label16"
            Me.label16.Size = New System.Drawing.Size(55, 20)
            Me.label16.TabIndex = 5
            Me.label16.Text = "Condition"
            Me.label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'comboCondition
            '
            Me.comboCondition.BackColor = System.Drawing.SystemColors.Window
            Me.comboCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.comboCondition.Location = New System.Drawing.Point(72, 100)
            Me.comboCondition.Name = "comboCondition"
            Me.comboCondition.Size = New System.Drawing.Size(85, 20)
            Me.comboCondition.TabIndex = 6
            '
            'FormMain
            '
            Me.AutoScale = False
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(754, 550)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.panel3, Me.panel2, Me.panel1})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Icon = CType(res.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.ImeMode = System.Windows.Forms.ImeMode.Disable
            Me.MaximizeBox = False
            Me.Menu = Me.mainMenu
            Me.Name = "FormMain"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Serial Communication Checker"
            Me.panel1.ResumeLayout(False)
            Me.panel2.ResumeLayout(False)
            Me.panel3.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub 'InitializeComponent

    End Class

End Namespace
