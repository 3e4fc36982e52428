namespace CommChk
{
	partial class FormMain
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows フォーム デザイナで生成されたコード

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMain));
			this.menuStrip1 = new System.Windows.Forms.MenuStrip();
			this.menuFile = new System.Windows.Forms.ToolStripMenuItem();
			this.menuFileOpenW = new System.Windows.Forms.ToolStripMenuItem();
			this.menuFileSaveW = new System.Windows.Forms.ToolStripMenuItem();
			this.menuLine1 = new System.Windows.Forms.ToolStripSeparator();
			this.menuFileOpenR = new System.Windows.Forms.ToolStripMenuItem();
			this.menuFileSaveR = new System.Windows.Forms.ToolStripMenuItem();
			this.menuLine2 = new System.Windows.Forms.ToolStripSeparator();
			this.menuFileExit = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelp = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpReadme = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpUpdateCheck = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpWebsite = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpAbout = new System.Windows.Forms.ToolStripMenuItem();
			this.labelLine1 = new System.Windows.Forms.Label();
			this.labelLine2 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.labelSection1 = new System.Windows.Forms.Label();
			this.buttonFormatW = new System.Windows.Forms.Button();
			this.labelSection2 = new System.Windows.Forms.Label();
			this.labelSection4 = new System.Windows.Forms.Label();
			this.label15 = new System.Windows.Forms.Label();
			this.comboMin = new System.Windows.Forms.ComboBox();
			this.comboMax = new System.Windows.Forms.ComboBox();
			this.label16 = new System.Windows.Forms.Label();
			this.checkContinuous = new System.Windows.Forms.CheckBox();
			this.labelSection5 = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.comboTimeOut = new System.Windows.Forms.ComboBox();
			this.label9 = new System.Windows.Forms.Label();
			this.label12 = new System.Windows.Forms.Label();
			this.labelBytesW = new System.Windows.Forms.Label();
			this.comboCondition = new System.Windows.Forms.ComboBox();
			this.label11 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.buttonFormatR = new System.Windows.Forms.Button();
			this.buttonUpdateR = new System.Windows.Forms.Button();
			this.labelBytesR = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.comboThread = new System.Windows.Forms.ComboBox();
			this.checkAutoUpdateR = new System.Windows.Forms.CheckBox();
			this.label10 = new System.Windows.Forms.Label();
			this.checkConnect = new System.Windows.Forms.CheckBox();
			this.label6 = new System.Windows.Forms.Label();
			this.comboParity = new System.Windows.Forms.ComboBox();
			this.comboStopBits = new System.Windows.Forms.ComboBox();
			this.checkRts = new System.Windows.Forms.CheckBox();
			this.comboHandShake = new System.Windows.Forms.ComboBox();
			this.labelCts = new System.Windows.Forms.Label();
			this.labelDsr = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.panel3 = new System.Windows.Forms.Panel();
			this.comboPort = new System.Windows.Forms.ComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.comboDataBits = new System.Windows.Forms.ComboBox();
			this.panel2 = new System.Windows.Forms.Panel();
			this.textDataR = new System.Windows.Forms.TextBox();
			this.buttonClearW = new System.Windows.Forms.Button();
			this.textDataW = new System.Windows.Forms.TextBox();
			this.comboModeW = new System.Windows.Forms.ComboBox();
			this.buttonWrite = new System.Windows.Forms.Button();
			this.comboModeR = new System.Windows.Forms.ComboBox();
			this.buttonClearR = new System.Windows.Forms.Button();
			this.labelSection3 = new System.Windows.Forms.Label();
			this.comboDelimiter = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.comboBaudRate = new System.Windows.Forms.ComboBox();
			this.checkDtr = new System.Windows.Forms.CheckBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.menuStrip1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// menuStrip1
			// 
			this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.menuFile,
			this.menuHelp});
			this.menuStrip1.Location = new System.Drawing.Point(0, 0);
			this.menuStrip1.Name = "menuStrip1";
			this.menuStrip1.Size = new System.Drawing.Size(754, 24);
			this.menuStrip1.TabIndex = 0;
			this.menuStrip1.Text = "menuStrip1";
			// 
			// menuFile
			// 
			this.menuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.menuFileOpenW,
			this.menuFileSaveW,
			this.menuLine1,
			this.menuFileOpenR,
			this.menuFileSaveR,
			this.menuLine2,
			this.menuFileExit});
			this.menuFile.Name = "menuFile";
			this.menuFile.Size = new System.Drawing.Size(211, 20);
			this.menuFile.Text = "&File";
			// 
			// menuFileOpenW
			// 
			this.menuFileOpenW.Name = "menuFileOpenW";
			this.menuFileOpenW.Size = new System.Drawing.Size(395, 22);
			this.menuFileOpenW.Text = "&Load Send Data";
			this.menuFileOpenW.Click += new System.EventHandler(this.menuFileOpenW_Click);
			// 
			// menuFileSaveW
			// 
			this.menuFileSaveW.Name = "menuFileSaveW";
			this.menuFileSaveW.Size = new System.Drawing.Size(395, 22);
			this.menuFileSaveW.Text = "&Save Send Data";
			this.menuFileSaveW.Click += new System.EventHandler(this.menuFileSaveW_Click);
			// 
			// menuLine1
			// 
			this.menuLine1.Name = "menuLine1";
			this.menuLine1.Size = new System.Drawing.Size(392, 6);
			// 
			// menuFileOpenR
			// 
			this.menuFileOpenR.Name = "menuFileOpenR";
			this.menuFileOpenR.Size = new System.Drawing.Size(395, 22);
			this.menuFileOpenR.Text = "L&oad Receive Data";
			this.menuFileOpenR.Click += new System.EventHandler(this.menuFileOpenR_Click);
			// 
			// menuFileSaveR
			// 
			this.menuFileSaveR.Name = "menuFileSaveR";
			this.menuFileSaveR.Size = new System.Drawing.Size(395, 22);
			this.menuFileSaveR.Text = "S&ave Receive Data";
			this.menuFileSaveR.Click += new System.EventHandler(this.menuFileSaveR_Click);
			// 
			// menuLine2
			// 
			this.menuLine2.Name = "menuLine2";
			this.menuLine2.Size = new System.Drawing.Size(392, 6);
			// 
			// menuFileExit
			// 
			this.menuFileExit.Name = "menuFileExit";
			this.menuFileExit.Size = new System.Drawing.Size(395, 22);
			this.menuFileExit.Text = "E&xit";
			this.menuFileExit.Click += new System.EventHandler(this.menuFileExit_Click);
			// 
			// menuHelp
			// 
			this.menuHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.menuHelpReadme,
			this.menuHelpUpdateCheck,
			this.menuHelpWebsite,
			this.menuHelpAbout});
			this.menuHelp.Name = "menuHelp";
			this.menuHelp.Size = new System.Drawing.Size(211, 20);
			this.menuHelp.Text = "&Help";
			// 
			// menuHelpReadme
			// 
			this.menuHelpReadme.Name = "menuHelpReadme";
			this.menuHelpReadme.Size = new System.Drawing.Size(432, 22);
			this.menuHelpReadme.Text = "&Readme";
			this.menuHelpReadme.Click += new System.EventHandler(this.menuHelpReadme_Click);
			// 
			// menuHelpUpdateCheck
			// 
			this.menuHelpUpdateCheck.Name = "menuHelpUpdateCheck";
			this.menuHelpUpdateCheck.Size = new System.Drawing.Size(432, 22);
			this.menuHelpUpdateCheck.Text = "&Check Latest Release";
			this.menuHelpUpdateCheck.Click += new System.EventHandler(this.menuHelpUpdateCheck_Click);
			// 
			// menuHelpWebsite
			// 
			this.menuHelpWebsite.Name = "menuHelpWebsite";
			this.menuHelpWebsite.Size = new System.Drawing.Size(432, 22);
			this.menuHelpWebsite.Text = "&Website";
			this.menuHelpWebsite.Click += new System.EventHandler(this.menuHelpWebsite_Click);
			// 
			// menuHelpAbout
			// 
			this.menuHelpAbout.Name = "menuHelpAbout";
			this.menuHelpAbout.Size = new System.Drawing.Size(432, 22);
			this.menuHelpAbout.Text = "&About";
			this.menuHelpAbout.Click += new System.EventHandler(this.menuHelpAbout_Click);
			// 
			// labelLine1
			// 
			this.labelLine1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelLine1.Location = new System.Drawing.Point(15, 50);
			this.labelLine1.Name = "labelLine1";
			this.labelLine1.Size = new System.Drawing.Size(142, 2);
			this.labelLine1.TabIndex = 1;
			this.labelLine1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelLine2
			// 
			this.labelLine2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelLine2.Location = new System.Drawing.Point(15, 315);
			this.labelLine2.Name = "labelLine2";
			this.labelLine2.Size = new System.Drawing.Size(142, 2);
			this.labelLine2.TabIndex = 19;
			this.labelLine2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(15, 250);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(65, 20);
			this.label7.TabIndex = 15;
			this.label7.Text = "Time Out";
			this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelSection1
			// 
			this.labelSection1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelSection1.Location = new System.Drawing.Point(15, 65);
			this.labelSection1.Name = "labelSection1";
			this.labelSection1.Size = new System.Drawing.Size(142, 22);
			this.labelSection1.TabIndex = 2;
			this.labelSection1.Text = "Communication Condition";
			this.labelSection1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// buttonFormatW
			// 
			this.buttonFormatW.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonFormatW.Location = new System.Drawing.Point(254, 46);
			this.buttonFormatW.Name = "buttonFormatW";
			this.buttonFormatW.Size = new System.Drawing.Size(60, 23);
			this.buttonFormatW.TabIndex = 3;
			this.buttonFormatW.Text = "Format";
			this.buttonFormatW.Click += new System.EventHandler(this.buttonFormatW_Click);
			// 
			// labelSection2
			// 
			this.labelSection2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelSection2.Location = new System.Drawing.Point(15, 330);
			this.labelSection2.Name = "labelSection2";
			this.labelSection2.Size = new System.Drawing.Size(142, 22);
			this.labelSection2.TabIndex = 20;
			this.labelSection2.Text = "Control / Monitor";
			this.labelSection2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelSection4
			// 
			this.labelSection4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelSection4.Location = new System.Drawing.Point(16, 298);
			this.labelSection4.Name = "labelSection4";
			this.labelSection4.Size = new System.Drawing.Size(365, 22);
			this.labelSection4.TabIndex = 11;
			this.labelSection4.Text = "Receive Data";
			this.labelSection4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(15, 75);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(55, 20);
			this.label15.TabIndex = 3;
			this.label15.Text = "Maximum";
			this.label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboMin
			// 
			this.comboMin.BackColor = System.Drawing.SystemColors.Window;
			this.comboMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboMin.Location = new System.Drawing.Point(72, 50);
			this.comboMin.Name = "comboMin";
			this.comboMin.Size = new System.Drawing.Size(85, 20);
			this.comboMin.TabIndex = 2;
			// 
			// comboMax
			// 
			this.comboMax.BackColor = System.Drawing.SystemColors.Window;
			this.comboMax.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboMax.Location = new System.Drawing.Point(72, 75);
			this.comboMax.Name = "comboMax";
			this.comboMax.Size = new System.Drawing.Size(85, 20);
			this.comboMax.TabIndex = 4;
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(15, 100);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(55, 20);
			this.label16.TabIndex = 5;
			this.label16.Text = "Condition";
			this.label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// checkContinuous
			// 
			this.checkContinuous.Appearance = System.Windows.Forms.Appearance.Button;
			this.checkContinuous.Enabled = false;
			this.checkContinuous.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.checkContinuous.Location = new System.Drawing.Point(15, 132);
			this.checkContinuous.Name = "checkContinuous";
			this.checkContinuous.Size = new System.Drawing.Size(142, 23);
			this.checkContinuous.TabIndex = 7;
			this.checkContinuous.Text = "Continuous Send";
			this.checkContinuous.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.checkContinuous.CheckedChanged += new System.EventHandler(this.checkContinuous_CheckedChanged);
			// 
			// labelSection5
			// 
			this.labelSection5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelSection5.Location = new System.Drawing.Point(15, 16);
			this.labelSection5.Name = "labelSection5";
			this.labelSection5.Size = new System.Drawing.Size(142, 22);
			this.labelSection5.TabIndex = 0;
			this.labelSection5.Text = "Auto Generation";
			this.labelSection5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(15, 50);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(55, 20);
			this.label14.TabIndex = 1;
			this.label14.Text = "Minimum";
			this.label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboTimeOut
			// 
			this.comboTimeOut.BackColor = System.Drawing.SystemColors.Window;
			this.comboTimeOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboTimeOut.Location = new System.Drawing.Point(80, 250);
			this.comboTimeOut.Name = "comboTimeOut";
			this.comboTimeOut.Size = new System.Drawing.Size(77, 20);
			this.comboTimeOut.TabIndex = 16;
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(16, 47);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(35, 20);
			this.label9.TabIndex = 1;
			this.label9.Text = "Mode";
			this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(16, 330);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(35, 20);
			this.label12.TabIndex = 12;
			this.label12.Text = "Mode";
			this.label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// labelBytesW
			// 
			this.labelBytesW.BackColor = System.Drawing.SystemColors.Window;
			this.labelBytesW.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelBytesW.Location = new System.Drawing.Point(301, 229);
			this.labelBytesW.Name = "labelBytesW";
			this.labelBytesW.Size = new System.Drawing.Size(80, 18);
			this.labelBytesW.TabIndex = 9;
			this.labelBytesW.Text = "0";
			this.labelBytesW.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// comboCondition
			// 
			this.comboCondition.BackColor = System.Drawing.SystemColors.Window;
			this.comboCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboCondition.Location = new System.Drawing.Point(72, 100);
			this.comboCondition.Name = "comboCondition";
			this.comboCondition.Size = new System.Drawing.Size(85, 20);
			this.comboCondition.TabIndex = 6;
			this.comboCondition.SelectedIndexChanged += new System.EventHandler(this.comboCondition_SelectedIndexChanged);
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(223, 228);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(70, 20);
			this.label11.TabIndex = 8;
			this.label11.Text = "Data Size";
			this.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(223, 511);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(70, 20);
			this.label13.TabIndex = 19;
			this.label13.Text = "Data Size";
			this.label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// buttonFormatR
			// 
			this.buttonFormatR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonFormatR.Location = new System.Drawing.Point(254, 329);
			this.buttonFormatR.Name = "buttonFormatR";
			this.buttonFormatR.Size = new System.Drawing.Size(60, 23);
			this.buttonFormatR.TabIndex = 14;
			this.buttonFormatR.Text = "Format";
			this.buttonFormatR.Click += new System.EventHandler(this.buttonFormatR_Click);
			// 
			// buttonUpdateR
			// 
			this.buttonUpdateR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonUpdateR.Location = new System.Drawing.Point(122, 510);
			this.buttonUpdateR.Name = "buttonUpdateR";
			this.buttonUpdateR.Size = new System.Drawing.Size(60, 23);
			this.buttonUpdateR.TabIndex = 18;
			this.buttonUpdateR.Text = "Update";
			this.buttonUpdateR.Click += new System.EventHandler(this.buttonUpdateR_Click);
			// 
			// labelBytesR
			// 
			this.labelBytesR.BackColor = System.Drawing.SystemColors.Window;
			this.labelBytesR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelBytesR.Location = new System.Drawing.Point(301, 512);
			this.labelBytesR.Name = "labelBytesR";
			this.labelBytesR.Size = new System.Drawing.Size(80, 18);
			this.labelBytesR.TabIndex = 20;
			this.labelBytesR.Text = "0";
			this.labelBytesR.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(15, 283);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(65, 20);
			this.label8.TabIndex = 17;
			this.label8.Text = "Thread";
			this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboThread
			// 
			this.comboThread.BackColor = System.Drawing.SystemColors.Window;
			this.comboThread.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboThread.Location = new System.Drawing.Point(80, 283);
			this.comboThread.Name = "comboThread";
			this.comboThread.Size = new System.Drawing.Size(77, 20);
			this.comboThread.TabIndex = 18;
			// 
			// checkAutoUpdateR
			// 
			this.checkAutoUpdateR.Appearance = System.Windows.Forms.Appearance.Button;
			this.checkAutoUpdateR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.checkAutoUpdateR.Location = new System.Drawing.Point(16, 510);
			this.checkAutoUpdateR.Name = "checkAutoUpdateR";
			this.checkAutoUpdateR.Size = new System.Drawing.Size(100, 23);
			this.checkAutoUpdateR.TabIndex = 17;
			this.checkAutoUpdateR.Text = "Auto Update";
			this.checkAutoUpdateR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.checkAutoUpdateR.CheckedChanged += new System.EventHandler(this.checkAutoUpdateR_CheckedChanged);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(16, 228);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(55, 20);
			this.label10.TabIndex = 6;
			this.label10.Text = "Delimiter";
			this.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// checkConnect
			// 
			this.checkConnect.Appearance = System.Windows.Forms.Appearance.Button;
			this.checkConnect.Enabled = false;
			this.checkConnect.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.checkConnect.Location = new System.Drawing.Point(15, 15);
			this.checkConnect.Name = "checkConnect";
			this.checkConnect.Size = new System.Drawing.Size(142, 23);
			this.checkConnect.TabIndex = 0;
			this.checkConnect.Text = "Connect";
			this.checkConnect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.checkConnect.CheckedChanged += new System.EventHandler(this.checkConnect_CheckedChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(15, 225);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(65, 20);
			this.label6.TabIndex = 13;
			this.label6.Text = "Handshake";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboParity
			// 
			this.comboParity.BackColor = System.Drawing.SystemColors.Window;
			this.comboParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboParity.Location = new System.Drawing.Point(80, 175);
			this.comboParity.Name = "comboParity";
			this.comboParity.Size = new System.Drawing.Size(77, 20);
			this.comboParity.TabIndex = 10;
			// 
			// comboStopBits
			// 
			this.comboStopBits.BackColor = System.Drawing.SystemColors.Window;
			this.comboStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboStopBits.Location = new System.Drawing.Point(80, 200);
			this.comboStopBits.Name = "comboStopBits";
			this.comboStopBits.Size = new System.Drawing.Size(77, 20);
			this.comboStopBits.TabIndex = 12;
			// 
			// checkRts
			// 
			this.checkRts.Appearance = System.Windows.Forms.Appearance.Button;
			this.checkRts.Enabled = false;
			this.checkRts.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.checkRts.Location = new System.Drawing.Point(15, 364);
			this.checkRts.Name = "checkRts";
			this.checkRts.Size = new System.Drawing.Size(66, 23);
			this.checkRts.TabIndex = 21;
			this.checkRts.Text = "RTS";
			this.checkRts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.checkRts.CheckedChanged += new System.EventHandler(this.checkRts_CheckedChanged);
			// 
			// comboHandShake
			// 
			this.comboHandShake.BackColor = System.Drawing.SystemColors.Window;
			this.comboHandShake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboHandShake.Location = new System.Drawing.Point(80, 225);
			this.comboHandShake.Name = "comboHandShake";
			this.comboHandShake.Size = new System.Drawing.Size(77, 20);
			this.comboHandShake.TabIndex = 14;
			// 
			// labelCts
			// 
			this.labelCts.BackColor = System.Drawing.SystemColors.Window;
			this.labelCts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelCts.Location = new System.Drawing.Point(91, 365);
			this.labelCts.Name = "labelCts";
			this.labelCts.Size = new System.Drawing.Size(66, 20);
			this.labelCts.TabIndex = 22;
			this.labelCts.Text = "----";
			this.labelCts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelDsr
			// 
			this.labelDsr.BackColor = System.Drawing.SystemColors.Window;
			this.labelDsr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelDsr.Location = new System.Drawing.Point(91, 395);
			this.labelDsr.Name = "labelDsr";
			this.labelDsr.Size = new System.Drawing.Size(66, 20);
			this.labelDsr.TabIndex = 24;
			this.labelDsr.Text = "----";
			this.labelDsr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(15, 200);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(65, 20);
			this.label5.TabIndex = 11;
			this.label5.Text = "Stop Bits";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(15, 100);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(65, 20);
			this.label1.TabIndex = 3;
			this.label1.Text = "Port";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// panel3
			// 
			this.panel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Left)));
			this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel3.Controls.Add(this.checkContinuous);
			this.panel3.Controls.Add(this.labelSection5);
			this.panel3.Controls.Add(this.label14);
			this.panel3.Controls.Add(this.label15);
			this.panel3.Controls.Add(this.comboMin);
			this.panel3.Controls.Add(this.comboMax);
			this.panel3.Controls.Add(this.label16);
			this.panel3.Controls.Add(this.comboCondition);
			this.panel3.Location = new System.Drawing.Point(578, 26);
			this.panel3.Name = "panel3";
			this.panel3.Size = new System.Drawing.Size(175, 550);
			this.panel3.TabIndex = 3;
			// 
			// comboPort
			// 
			this.comboPort.BackColor = System.Drawing.SystemColors.Window;
			this.comboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboPort.Location = new System.Drawing.Point(80, 100);
			this.comboPort.Name = "comboPort";
			this.comboPort.Size = new System.Drawing.Size(77, 20);
			this.comboPort.TabIndex = 4;
			this.comboPort.SelectedIndexChanged += new System.EventHandler(this.comboPort_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(15, 125);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(65, 20);
			this.label2.TabIndex = 5;
			this.label2.Text = "Baud Rate";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboDataBits
			// 
			this.comboDataBits.BackColor = System.Drawing.SystemColors.Window;
			this.comboDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboDataBits.Location = new System.Drawing.Point(80, 150);
			this.comboDataBits.Name = "comboDataBits";
			this.comboDataBits.Size = new System.Drawing.Size(77, 20);
			this.comboDataBits.TabIndex = 8;
			// 
			// panel2
			// 
			this.panel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Left)));
			this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel2.Controls.Add(this.buttonUpdateR);
			this.panel2.Controls.Add(this.labelBytesR);
			this.panel2.Controls.Add(this.checkAutoUpdateR);
			this.panel2.Controls.Add(this.textDataR);
			this.panel2.Controls.Add(this.buttonFormatR);
			this.panel2.Controls.Add(this.buttonClearW);
			this.panel2.Controls.Add(this.textDataW);
			this.panel2.Controls.Add(this.buttonFormatW);
			this.panel2.Controls.Add(this.comboModeW);
			this.panel2.Controls.Add(this.buttonWrite);
			this.panel2.Controls.Add(this.comboModeR);
			this.panel2.Controls.Add(this.buttonClearR);
			this.panel2.Controls.Add(this.labelSection4);
			this.panel2.Controls.Add(this.label9);
			this.panel2.Controls.Add(this.label12);
			this.panel2.Controls.Add(this.labelBytesW);
			this.panel2.Controls.Add(this.labelSection3);
			this.panel2.Controls.Add(this.label11);
			this.panel2.Controls.Add(this.label13);
			this.panel2.Controls.Add(this.label10);
			this.panel2.Controls.Add(this.comboDelimiter);
			this.panel2.Location = new System.Drawing.Point(178, 26);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(399, 550);
			this.panel2.TabIndex = 2;
			// 
			// textDataR
			// 
			this.textDataR.BackColor = System.Drawing.SystemColors.Window;
			this.textDataR.Location = new System.Drawing.Point(16, 358);
			this.textDataR.MaxLength = 2147483647;
			this.textDataR.Multiline = true;
			this.textDataR.Name = "textDataR";
			this.textDataR.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textDataR.Size = new System.Drawing.Size(365, 145);
			this.textDataR.TabIndex = 16;
			this.textDataR.WordWrap = false;
			this.textDataR.Leave += new System.EventHandler(this.textDataR_Leave);
			this.textDataR.Enter += new System.EventHandler(this.textDataR_Enter);
			// 
			// buttonClearW
			// 
			this.buttonClearW.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonClearW.Location = new System.Drawing.Point(321, 46);
			this.buttonClearW.Name = "buttonClearW";
			this.buttonClearW.Size = new System.Drawing.Size(60, 23);
			this.buttonClearW.TabIndex = 4;
			this.buttonClearW.Text = "Clear";
			this.buttonClearW.Click += new System.EventHandler(this.buttonClearW_Click);
			// 
			// textDataW
			// 
			this.textDataW.BackColor = System.Drawing.SystemColors.Window;
			this.textDataW.Location = new System.Drawing.Point(16, 75);
			this.textDataW.MaxLength = 2147483647;
			this.textDataW.Multiline = true;
			this.textDataW.Name = "textDataW";
			this.textDataW.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textDataW.Size = new System.Drawing.Size(365, 145);
			this.textDataW.TabIndex = 5;
			this.textDataW.WordWrap = false;
			this.textDataW.Leave += new System.EventHandler(this.textDataW_Leave);
			this.textDataW.Enter += new System.EventHandler(this.textDataW_Enter);
			// 
			// comboModeW
			// 
			this.comboModeW.BackColor = System.Drawing.SystemColors.Window;
			this.comboModeW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboModeW.Location = new System.Drawing.Point(55, 47);
			this.comboModeW.Name = "comboModeW";
			this.comboModeW.Size = new System.Drawing.Size(150, 20);
			this.comboModeW.TabIndex = 2;
			this.comboModeW.SelectedIndexChanged += new System.EventHandler(this.comboModeW_SelectedIndexChanged);
			this.comboModeW.Enter += new System.EventHandler(this.comboModeW_Enter);
			// 
			// buttonWrite
			// 
			this.buttonWrite.Enabled = false;
			this.buttonWrite.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonWrite.Location = new System.Drawing.Point(16, 260);
			this.buttonWrite.Name = "buttonWrite";
			this.buttonWrite.Size = new System.Drawing.Size(365, 23);
			this.buttonWrite.TabIndex = 10;
			this.buttonWrite.Text = "Send";
			this.buttonWrite.Click += new System.EventHandler(this.buttonWrite_Click);
			// 
			// comboModeR
			// 
			this.comboModeR.BackColor = System.Drawing.SystemColors.Window;
			this.comboModeR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboModeR.Location = new System.Drawing.Point(55, 330);
			this.comboModeR.Name = "comboModeR";
			this.comboModeR.Size = new System.Drawing.Size(150, 20);
			this.comboModeR.TabIndex = 13;
			this.comboModeR.SelectedIndexChanged += new System.EventHandler(this.comboModeR_SelectedIndexChanged);
			this.comboModeR.Enter += new System.EventHandler(this.comboModeR_Enter);
			// 
			// buttonClearR
			// 
			this.buttonClearR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonClearR.Location = new System.Drawing.Point(321, 329);
			this.buttonClearR.Name = "buttonClearR";
			this.buttonClearR.Size = new System.Drawing.Size(60, 23);
			this.buttonClearR.TabIndex = 15;
			this.buttonClearR.Text = "Clear";
			this.buttonClearR.Click += new System.EventHandler(this.buttonClearR_Click);
			// 
			// labelSection3
			// 
			this.labelSection3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.labelSection3.Location = new System.Drawing.Point(16, 15);
			this.labelSection3.Name = "labelSection3";
			this.labelSection3.Size = new System.Drawing.Size(365, 22);
			this.labelSection3.TabIndex = 0;
			this.labelSection3.Text = "Send Data";
			this.labelSection3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// comboDelimiter
			// 
			this.comboDelimiter.BackColor = System.Drawing.SystemColors.Window;
			this.comboDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboDelimiter.Location = new System.Drawing.Point(75, 228);
			this.comboDelimiter.Name = "comboDelimiter";
			this.comboDelimiter.Size = new System.Drawing.Size(75, 20);
			this.comboDelimiter.TabIndex = 7;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(15, 150);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(65, 20);
			this.label3.TabIndex = 7;
			this.label3.Text = "Data Bits";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(15, 175);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(65, 20);
			this.label4.TabIndex = 9;
			this.label4.Text = "Parity";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboBaudRate
			// 
			this.comboBaudRate.BackColor = System.Drawing.SystemColors.Window;
			this.comboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBaudRate.Location = new System.Drawing.Point(80, 125);
			this.comboBaudRate.Name = "comboBaudRate";
			this.comboBaudRate.Size = new System.Drawing.Size(77, 20);
			this.comboBaudRate.TabIndex = 6;
			// 
			// checkDtr
			// 
			this.checkDtr.Appearance = System.Windows.Forms.Appearance.Button;
			this.checkDtr.Enabled = false;
			this.checkDtr.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.checkDtr.Location = new System.Drawing.Point(15, 394);
			this.checkDtr.Name = "checkDtr";
			this.checkDtr.Size = new System.Drawing.Size(66, 23);
			this.checkDtr.TabIndex = 23;
			this.checkDtr.Text = "DTR";
			this.checkDtr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.checkDtr.CheckedChanged += new System.EventHandler(this.checkDtr_CheckedChanged);
			// 
			// panel1
			// 
			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Left)));
			this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel1.Controls.Add(this.checkConnect);
			this.panel1.Controls.Add(this.labelLine1);
			this.panel1.Controls.Add(this.label6);
			this.panel1.Controls.Add(this.labelLine2);
			this.panel1.Controls.Add(this.comboParity);
			this.panel1.Controls.Add(this.label7);
			this.panel1.Controls.Add(this.comboDataBits);
			this.panel1.Controls.Add(this.comboStopBits);
			this.panel1.Controls.Add(this.checkRts);
			this.panel1.Controls.Add(this.checkDtr);
			this.panel1.Controls.Add(this.comboHandShake);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Controls.Add(this.labelCts);
			this.panel1.Controls.Add(this.labelSection1);
			this.panel1.Controls.Add(this.labelSection2);
			this.panel1.Controls.Add(this.labelDsr);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.label3);
			this.panel1.Controls.Add(this.comboPort);
			this.panel1.Controls.Add(this.label4);
			this.panel1.Controls.Add(this.comboBaudRate);
			this.panel1.Controls.Add(this.comboTimeOut);
			this.panel1.Controls.Add(this.label5);
			this.panel1.Controls.Add(this.label8);
			this.panel1.Controls.Add(this.comboThread);
			this.panel1.Location = new System.Drawing.Point(2, 26);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(175, 550);
			this.panel1.TabIndex = 1;
			// 
			// FormMain
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.ClientSize = new System.Drawing.Size(754, 578);
			this.Controls.Add(this.panel3);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.menuStrip1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MainMenuStrip = this.menuStrip1;
			this.MaximizeBox = false;
			this.Name = "FormMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Serial Communication Checker";
			this.Load += new System.EventHandler(this.FormMain_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormMain_FormClosing);
			this.menuStrip1.ResumeLayout(false);
			this.menuStrip1.PerformLayout();
			this.panel3.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.MenuStrip menuStrip1;
		private System.Windows.Forms.ToolStripMenuItem menuFile;
		private System.Windows.Forms.ToolStripMenuItem menuFileExit;
		private System.Windows.Forms.ToolStripMenuItem menuHelp;
		private System.Windows.Forms.ToolStripMenuItem menuHelpReadme;
		private System.Windows.Forms.ToolStripMenuItem menuHelpWebsite;
		private System.Windows.Forms.ToolStripMenuItem menuHelpAbout;
		private System.Windows.Forms.Label labelLine1;
		private System.Windows.Forms.Label labelLine2;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label labelSection1;
		private System.Windows.Forms.Button buttonFormatW;
		private System.Windows.Forms.Label labelSection2;
		private System.Windows.Forms.Label labelSection4;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.ComboBox comboMin;
		private System.Windows.Forms.ComboBox comboMax;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.CheckBox checkContinuous;
		private System.Windows.Forms.Label labelSection5;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.ComboBox comboTimeOut;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label labelBytesW;
		private System.Windows.Forms.ComboBox comboCondition;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Button buttonFormatR;
		private System.Windows.Forms.Button buttonUpdateR;
		private System.Windows.Forms.Label labelBytesR;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.ComboBox comboThread;
		private System.Windows.Forms.CheckBox checkAutoUpdateR;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.CheckBox checkConnect;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.ComboBox comboParity;
		private System.Windows.Forms.ComboBox comboStopBits;
		private System.Windows.Forms.CheckBox checkRts;
		private System.Windows.Forms.ComboBox comboHandShake;
		private System.Windows.Forms.Label labelCts;
		private System.Windows.Forms.Label labelDsr;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.ComboBox comboPort;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.ComboBox comboDataBits;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.TextBox textDataR;
		private System.Windows.Forms.Button buttonClearW;
		private System.Windows.Forms.TextBox textDataW;
		private System.Windows.Forms.ComboBox comboModeW;
		private System.Windows.Forms.Button buttonWrite;
		private System.Windows.Forms.ComboBox comboModeR;
		private System.Windows.Forms.Button buttonClearR;
		private System.Windows.Forms.Label labelSection3;
		private System.Windows.Forms.ComboBox comboDelimiter;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox comboBaudRate;
		private System.Windows.Forms.CheckBox checkDtr;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.ToolStripMenuItem menuFileOpenW;
		private System.Windows.Forms.ToolStripMenuItem menuFileSaveW;
		private System.Windows.Forms.ToolStripSeparator menuLine1;
		private System.Windows.Forms.ToolStripMenuItem menuFileOpenR;
		private System.Windows.Forms.ToolStripMenuItem menuFileSaveR;
		private System.Windows.Forms.ToolStripSeparator menuLine2;
		private System.Windows.Forms.ToolStripMenuItem menuHelpUpdateCheck;
	}
}
