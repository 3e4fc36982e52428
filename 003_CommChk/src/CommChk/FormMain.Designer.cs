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

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMain));
			this.menuStrip1 = new System.Windows.Forms.MenuStrip();
			this.menuFile = new System.Windows.Forms.ToolStripMenuItem();
			this.menuFileExit = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelp = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpReadme = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpWebsite = new System.Windows.Forms.ToolStripMenuItem();
			this.menuHelpAbout = new System.Windows.Forms.ToolStripMenuItem();
			this.labelLine1 = new System.Windows.Forms.Label();
			this.labelLine2 = new System.Windows.Forms.Label();
			this.labelSection1 = new System.Windows.Forms.Label();
			this.buttonFormatW = new System.Windows.Forms.Button();
			this.labelSection2 = new System.Windows.Forms.Label();
			this.labelSection4 = new System.Windows.Forms.Label();
			this.labelSection5 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.label12 = new System.Windows.Forms.Label();
			this.labelBytesW = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.buttonFormatR = new System.Windows.Forms.Button();
			this.buttonUpdateR = new System.Windows.Forms.Button();
			this.labelBytesR = new System.Windows.Forms.Label();
			this.checkAutoUpdateR = new System.Windows.Forms.CheckBox();
			this.label10 = new System.Windows.Forms.Label();
			this.checkConnect = new System.Windows.Forms.CheckBox();
			this.label1 = new System.Windows.Forms.Label();
			this.panel3 = new System.Windows.Forms.Panel();
			this.comboPort = new System.Windows.Forms.ComboBox();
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
				this.menuFileExit});
			this.menuFile.Name = "menuFile";
			this.menuFile.Size = new System.Drawing.Size(211, 20);
			this.menuFile.Text = "&File";
			// 
			// menuFileExit
			// 
			this.menuFileExit.Name = "menuFileExit";
			this.menuFileExit.Size = new System.Drawing.Size(255, 22);
			this.menuFileExit.Text = "E&xit";
			this.menuFileExit.Click += new System.EventHandler(this.menuFileExit_Click);
			// 
			// menuHelp
			// 
			this.menuHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.menuHelpReadme,
				this.menuHelpWebsite,
				this.menuHelpAbout});
			this.menuHelp.Name = "menuHelp";
			this.menuHelp.Size = new System.Drawing.Size(211, 20);
			this.menuHelp.Text = "&Help";
			// 
			// menuHelpReadme
			// 
			this.menuHelpReadme.Name = "menuHelpReadme";
			this.menuHelpReadme.Size = new System.Drawing.Size(321, 22);
			this.menuHelpReadme.Text = "&Readme";
			this.menuHelpReadme.Click += new System.EventHandler(this.menuHelpReadme_Click);
			// 
			// menuHelpWebsite
			// 
			this.menuHelpWebsite.Name = "menuHelpWebsite";
			this.menuHelpWebsite.Size = new System.Drawing.Size(321, 22);
			this.menuHelpWebsite.Text = "&Telsano";
			this.menuHelpWebsite.Click += new System.EventHandler(this.menuHelpWebsite_Click);
			// 
			// menuHelpAbout
			// 
			this.menuHelpAbout.Name = "menuHelpAbout";
			this.menuHelpAbout.Size = new System.Drawing.Size(321, 22);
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
			this.panel3.Controls.Add(this.labelSection5);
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
			this.textDataR.MaxLength = int.MaxValue;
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
			this.textDataW.MaxLength = int.MaxValue;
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
			// panel1
			// 
			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
				| System.Windows.Forms.AnchorStyles.Left)));
			this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel1.Controls.Add(this.checkConnect);
			this.panel1.Controls.Add(this.labelLine1);
			this.panel1.Controls.Add(this.labelLine2);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Controls.Add(this.labelSection1);
			this.panel1.Controls.Add(this.labelSection2);
			this.panel1.Controls.Add(this.comboPort);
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
		private System.Windows.Forms.Label labelSection1;
		private System.Windows.Forms.Button buttonFormatW;
		private System.Windows.Forms.Label labelSection2;
		private System.Windows.Forms.Label labelSection4;
		private System.Windows.Forms.Label labelSection5;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label labelBytesW;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Button buttonFormatR;
		private System.Windows.Forms.Button buttonUpdateR;
		private System.Windows.Forms.Label labelBytesR;
		private System.Windows.Forms.CheckBox checkAutoUpdateR;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.CheckBox checkConnect;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.ComboBox comboPort;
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
		private System.Windows.Forms.Panel panel1;
	}
}
