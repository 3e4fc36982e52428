/*
 * Runs a serial-port test window: the user picks port settings, opens the port, sends bytes typed
 * in one of several text modes, and watches received bytes shown in a chosen mode. Typed text is
 * parsed by convertToBinary into _bytesMain_W, and Send appends it, with an optional delimiter, to
 * _bytesWaiting_W under a lock. beginCommLoop runs either inside the Connect handler on the UI
 * thread or on its own thread, depending on the Thread combo. It writes the queued bytes, reads
 * incoming bytes into _sbBuff_R through convertToText, and drives the continuous byte generator.
 * The lookup tables must be filled by setupDataForConvert before any conversion. Combo indexes are
 * restored from an ini store at Load and saved at Closing.
 */
extern alias Dialogs;
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace CommChk
{
	public class FormMain : System.Windows.Forms.Form
	{
		private const int	ONE_K				= 1024;
		private const int	ONE_M				= 1048576;
		private const int	LINE_BYTES_HEX		= 16;
		private const int	LINE_BYTES_DECIMAL	= 12;
		/// <summary>
		/// Used as the number of COM ports probed, the size of the three lookup tables (one entry
		/// per byte value 0-255) and the number of Min/Max items.
		/// </summary>
		private const int	PORT_NUM_MAX		= 256;

		private System.Windows.Forms.Label	label1;
		private System.Windows.Forms.Label	label2;
		private System.Windows.Forms.Label	label3;
		private System.Windows.Forms.Label	label4;
		private System.Windows.Forms.Label	label5;
		private System.Windows.Forms.Label	label6;
		private System.Windows.Forms.Panel	panel1;
		private System.Windows.Forms.Panel	panel2;
		private System.Windows.Forms.Panel	panel3;
		
		private System.Windows.Forms.MenuItem	menuFile;
		private System.Windows.Forms.MenuItem	menuFileExit;
		private System.Windows.Forms.MenuItem	menuHelp;
		private System.Windows.Forms.MenuItem	menuHelpReadme;
		private System.Windows.Forms.MenuItem	menuHelpAbout;
		private System.Windows.Forms.ComboBox	comboPort;
		private System.Windows.Forms.ComboBox	comboBaudRate;
		private System.Windows.Forms.ComboBox	comboDataBits;
		private System.Windows.Forms.ComboBox	comboParity;
		private System.Windows.Forms.ComboBox	comboStopBits;
		private System.Windows.Forms.ComboBox	comboHandShake;
		
		private System.Windows.Forms.CheckBox	checkRts;
		
		private System.Windows.Forms.CheckBox	checkConnect;
		
		private System.Windows.Forms.CheckBox	checkDtr;
		
		private System.Windows.Forms.Label	labelSection3;
		
		private System.Windows.Forms.Button buttonWrite;
		
		private System.Windows.Forms.Label	labelSection4;
		
		private System.Windows.Forms.Label	labelLine1;
		private System.Windows.Forms.Label	labelSection2;
		
		private System.Windows.Forms.Label	labelLine2;
		private System.Windows.Forms.Label	labelSection1;
		private System.Windows.Forms.Label	labelSection5;
		
		private System.Windows.Forms.ComboBox	comboMin;
		private System.Windows.Forms.ComboBox	comboMax;
		private System.Windows.Forms.MainMenu mainMenu;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label9;
		
		private System.Windows.Forms.Label labelCts;
		private System.Windows.Forms.Label labelDsr;
		
		private System.Windows.Forms.ComboBox comboModeW;
		private System.Windows.Forms.ComboBox comboModeR;
		private System.Windows.Forms.ComboBox comboDelimiter;
		
		private System.Windows.Forms.TextBox textDataW;
		private System.Windows.Forms.Button buttonClearW;
		
		private System.Windows.Forms.Button buttonClearR;
		
		private System.Windows.Forms.TextBox textDataR;
		private System.Windows.Forms.Button buttonFormatW;
		
		private System.Windows.Forms.ComboBox comboTimeOut;
		
		private System.Windows.Forms.CheckBox checkContinuous;
		private System.Windows.Forms.ComboBox comboCondition;
		
		private System.Windows.Forms.Button buttonFormatR;
		
		private System.Windows.Forms.MenuItem menuFileOpenW;
		private System.Windows.Forms.MenuItem menuFileOpenR;
		private System.Windows.Forms.MenuItem menuFileSaveW;
		private System.Windows.Forms.MenuItem menuFileSaveR;
		
		private System.Windows.Forms.CheckBox checkAutoUpdateR;

		private System.Windows.Forms.Label labelBytesR;
		private System.Windows.Forms.Button buttonUpdateR;
		private System.Windows.Forms.Label labelBytesW;
		private System.Windows.Forms.ComboBox comboThread;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label10;
		
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.MenuItem menuLine1;
		private System.Windows.Forms.MenuItem menuLine2;
		private System.Windows.Forms.MenuItem menuHelpWebsite;
		private System.Windows.Forms.MenuItem menuHelpUpdateCheck;
		/// <summary>
		/// Set only when the loop runs on its own thread (Thread ON) and null otherwise;
		/// FormMain_Closing uses null to tell that the loop is running inside the Connect handler.
		/// </summary>
		private System.Threading.Thread		_threadBCL;
		
		private System.ComponentModel.Container	components	= null;

		/// <summary>
		/// A single port object is used both for probing ports in setupControls and for the live
		/// connection.
		/// </summary>
		private Telsano.Comm.AwComm	_comm	= new Telsano.Comm.AwComm();
		private Telsano.Setting.AwIni	_ini	= new Telsano.Setting.AwIni();
		private Telsano.ExEncoding.AwCodeConvert	_codeConvert	= new Telsano.ExEncoding.AwCodeConvert();
		/// <summary>
		/// Holds the whole received text in the current receive mode, including text gathered while
		/// auto update is off. The Update button and the auto update toggle copy it into textDataR,
		/// and convertToText reads its length to continue line wrapping.
		/// </summary>
		private System.Text.StringBuilder	_sbBuff_R	= new System.Text.StringBuilder();

		/// <summary>
		/// Indexed by byte value and filled by setupDataForConvert; convertToText looks each byte
		/// up here instead of formatting it.
		/// </summary>
		private string[]	_hex		= new string[PORT_NUM_MAX];
		private string[]	_decimal	= new string[PORT_NUM_MAX];
		private string[]	_ascii		= new string[PORT_NUM_MAX];
		/// <summary>
		/// A one-character string (U+0080) set in FormMain_Load; it stands in for byte 0 and bytes
		/// 128-255 in the ASCII view, and convertToBinary turns it back into 0.
		/// </summary>
		private string	_charNull;
		
		/// <summary>
		/// Condition of the comm loop; clearing it in the Connect handler ends the loop after its
		/// current pass.
		/// </summary>
		private bool	_connected	= false;
		
		/// <summary>
		/// The bytes behind each text box; null means empty, and getArrayLength treats null as
		/// length 0.
		/// </summary>
		private byte[]	_bytesMain_W	= null;
		private byte[]	_bytesMain_R	= null;
		
		/// <summary>
		/// Mode indexes as used by convertToText: 0 hex, 1 decimal, 2 ASCII, 3 ISO, 4 EIA.
		/// </summary>
		private int		_mode_W			= 0;
		private int		_mode_R			= 0;

		/// <summary>
		/// Byte counts shown by setupCounter; the receive count grows with each read in the loop.
		/// </summary>
		private int		_bytesLen_W		= 0;
		private int		_bytesLen_R		= 0;
		
		private bool	_textChanged_W	= false;
		/// <summary>
		/// The loop sets the receive flag when data arrives, so comboModeR_Enter re-parses
		/// textDataR before the mode changes.
		/// </summary>
		private bool	_textChanged_R	= false;
		/// <summary>
		/// Text captured on Enter and compared on Leave, so the text is re-parsed only when the
		/// user edited it.
		/// </summary>
		private string	_compareText_W;
		private string	_compareText_R;
		
		/// <summary>
		/// Copy of the Auto Update check state, read by the loop so that it need not read the
		/// control from another thread.
		/// </summary>
		private bool	_autoUpdateEnabled_R	= false;
		
		/// <summary>
		/// Bytes queued by Send and not yet written; null when nothing is waiting. The Send handler
		/// and the loop exchange it only inside _lockWaiting_W.
		/// </summary>
		private byte[]  _bytesWaiting_W	= null;
		private readonly object	_lockWaiting_W	= new object();	// the loop's take and Send's append
		
		/// <summary>
		/// Settings and progress of Continuous Send. _conditionIndex_LW gates each write, current
		/// runs from min to max and wraps, and _wroteCount_LW with _startTicks_LW paces the output
		/// to the baud rate.
		/// </summary>
		private bool	_enabled_LW		= false;
		private int		_conditionIndex_LW	= 0;
		private byte	_minValue_LW	= 0;
		private byte	_maxValue_LW	= 255;
		private byte	_currentValue_LW= 0;
		private int		_wroteCount_LW	= 0;
		private long	_startTicks_LW	= 0;
		
		/// <summary>
		/// When set, FormMain_Closing skips its confirmation, and the Connect handler calls Close
		/// again after a single-thread loop ends.
		/// </summary>
		private bool	_immediateCloseRequested	= false;
		
		/// <summary>
		/// Toggle buttons switch to the bold font while checked and back to regular when unchecked.
		/// </summary>
		private System.Drawing.Font	_fontRegular;
		private System.Drawing.Font	_fontBold;
		
		public FormMain()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			this.InitializeComponent();
			// The About box shows the edition from the Dialogs library's own AppValue.
			Dialogs::CommChk.AppValue.EditionName = AppValue.EditionName;
		}

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		
		/// <summary>
		/// Builds three panels: connection settings and line control on the left, send and receive
		/// areas in the middle, and auto generation on the right. Connect, RTS and DTR start
		/// disabled until comboPort selects a port, and Send and Continuous Send stay disabled
		/// until a connection is opened.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FormMain));
			comboPort = new System.Windows.Forms.ComboBox();
			label1 = new System.Windows.Forms.Label();
			comboBaudRate = new System.Windows.Forms.ComboBox();
			label2 = new System.Windows.Forms.Label();
			label3 = new System.Windows.Forms.Label();
			comboDataBits = new System.Windows.Forms.ComboBox();
			label4 = new System.Windows.Forms.Label();
			label5 = new System.Windows.Forms.Label();
			label6 = new System.Windows.Forms.Label();
			comboParity = new System.Windows.Forms.ComboBox();
			comboStopBits = new System.Windows.Forms.ComboBox();
			comboHandShake = new System.Windows.Forms.ComboBox();
			labelCts = new System.Windows.Forms.Label();
			checkRts = new System.Windows.Forms.CheckBox();
			checkConnect = new System.Windows.Forms.CheckBox();
			labelDsr = new System.Windows.Forms.Label();
			checkDtr = new System.Windows.Forms.CheckBox();
			comboModeW = new System.Windows.Forms.ComboBox();
			comboModeR = new System.Windows.Forms.ComboBox();
			comboDelimiter = new System.Windows.Forms.ComboBox();
			labelSection3 = new System.Windows.Forms.Label();
			textDataW = new System.Windows.Forms.TextBox();
			buttonClearW = new System.Windows.Forms.Button();
			buttonWrite = new System.Windows.Forms.Button();
			buttonClearR = new System.Windows.Forms.Button();
			textDataR = new System.Windows.Forms.TextBox();
			mainMenu = new System.Windows.Forms.MainMenu();
			menuFile = new System.Windows.Forms.MenuItem();
			menuFileOpenW = new System.Windows.Forms.MenuItem();
			menuFileSaveW = new System.Windows.Forms.MenuItem();
			menuLine1 = new System.Windows.Forms.MenuItem();
			menuFileOpenR = new System.Windows.Forms.MenuItem();
			menuFileSaveR = new System.Windows.Forms.MenuItem();
			menuLine2 = new System.Windows.Forms.MenuItem();
			menuFileExit = new System.Windows.Forms.MenuItem();
			menuHelp = new System.Windows.Forms.MenuItem();
			menuHelpReadme = new System.Windows.Forms.MenuItem();
			menuHelpUpdateCheck = new System.Windows.Forms.MenuItem();
			menuHelpWebsite = new System.Windows.Forms.MenuItem();
			menuHelpAbout = new System.Windows.Forms.MenuItem();
			labelSection4 = new System.Windows.Forms.Label();
			buttonFormatW = new System.Windows.Forms.Button();
			labelLine1 = new System.Windows.Forms.Label();
			panel1 = new System.Windows.Forms.Panel();
			labelLine2 = new System.Windows.Forms.Label();
			label7 = new System.Windows.Forms.Label();
			labelSection1 = new System.Windows.Forms.Label();
			labelSection2 = new System.Windows.Forms.Label();
			comboTimeOut = new System.Windows.Forms.ComboBox();
			label8 = new System.Windows.Forms.Label();
			comboThread = new System.Windows.Forms.ComboBox();
			label10 = new System.Windows.Forms.Label();
			panel2 = new System.Windows.Forms.Panel();
			buttonUpdateR = new System.Windows.Forms.Button();
			labelBytesR = new System.Windows.Forms.Label();
			checkAutoUpdateR = new System.Windows.Forms.CheckBox();
			buttonFormatR = new System.Windows.Forms.Button();
			label9 = new System.Windows.Forms.Label();
			label12 = new System.Windows.Forms.Label();
			labelBytesW = new System.Windows.Forms.Label();
			label11 = new System.Windows.Forms.Label();
			label13 = new System.Windows.Forms.Label();
			panel3 = new System.Windows.Forms.Panel();
			checkContinuous = new System.Windows.Forms.CheckBox();
			labelSection5 = new System.Windows.Forms.Label();
			label14 = new System.Windows.Forms.Label();
			label15 = new System.Windows.Forms.Label();
			comboMin = new System.Windows.Forms.ComboBox();
			comboMax = new System.Windows.Forms.ComboBox();
			label16 = new System.Windows.Forms.Label();
			comboCondition = new System.Windows.Forms.ComboBox();
			panel1.SuspendLayout();
			panel2.SuspendLayout();
			panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// comboPort
			// 
			this.comboPort.BackColor = System.Drawing.SystemColors.Window;
			this.comboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboPort.Location = new System.Drawing.Point(80, 100);
			this.comboPort.Name = "comboPort";
			this.comboPort.Size = new System.Drawing.Size(77, 20);
			this.comboPort.TabIndex = 4;
			this.comboPort.SelectedIndexChanged += new System.EventHandler(comboPort_SelectedIndexChanged);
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
			// comboBaudRate
			// 
			this.comboBaudRate.BackColor = System.Drawing.SystemColors.Window;
			this.comboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBaudRate.Location = new System.Drawing.Point(80, 125);
			this.comboBaudRate.Name = "comboBaudRate";
			this.comboBaudRate.Size = new System.Drawing.Size(77, 20);
			this.comboBaudRate.TabIndex = 6;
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
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(15, 150);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(65, 20);
			this.label3.TabIndex = 7;
			this.label3.Text = "Data Bits";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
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
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(15, 175);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(65, 20);
			this.label4.TabIndex = 9;
			this.label4.Text = "Parity";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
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
			this.checkRts.CheckedChanged += new System.EventHandler(checkRts_CheckedChanged);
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
			this.checkConnect.CheckedChanged += new System.EventHandler(checkConnect_CheckedChanged);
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
			this.checkDtr.CheckedChanged += new System.EventHandler(checkDtr_CheckedChanged);
			// 
			// comboModeW
			// 
			this.comboModeW.BackColor = System.Drawing.SystemColors.Window;
			this.comboModeW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboModeW.Location = new System.Drawing.Point(55, 47);
			this.comboModeW.Name = "comboModeW";
			this.comboModeW.Size = new System.Drawing.Size(150, 20);
			this.comboModeW.TabIndex = 2;
			this.comboModeW.SelectedIndexChanged += new System.EventHandler(comboModeW_SelectedIndexChanged);
			this.comboModeW.Enter += new System.EventHandler(comboModeW_Enter);
			// 
			// comboModeR
			// 
			this.comboModeR.BackColor = System.Drawing.SystemColors.Window;
			this.comboModeR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboModeR.Location = new System.Drawing.Point(55, 330);
			this.comboModeR.Name = "comboModeR";
			this.comboModeR.Size = new System.Drawing.Size(150, 20);
			this.comboModeR.TabIndex = 13;
			this.comboModeR.SelectedIndexChanged += new System.EventHandler(comboModeR_SelectedIndexChanged);
			this.comboModeR.Enter += new System.EventHandler(comboModeR_Enter);
			// 
			// comboDelimiter
			// 
			this.comboDelimiter.BackColor = System.Drawing.SystemColors.Window;
			this.comboDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboDelimiter.Location = new System.Drawing.Point(70, 228);
			this.comboDelimiter.Name = "comboDelimiter";
			this.comboDelimiter.Size = new System.Drawing.Size(75, 20);
			this.comboDelimiter.TabIndex = 7;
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
			this.textDataW.Text = "";
			this.textDataW.WordWrap = false;
			this.textDataW.Leave += new System.EventHandler(textDataW_Leave);
			this.textDataW.Enter += new System.EventHandler(textDataW_Enter);
			// 
			// buttonClearW
			// 
			this.buttonClearW.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonClearW.Location = new System.Drawing.Point(321, 46);
			this.buttonClearW.Name = "buttonClearW";
			this.buttonClearW.Size = new System.Drawing.Size(60, 23);
			this.buttonClearW.TabIndex = 4;
			this.buttonClearW.Text = "Clear";
			this.buttonClearW.Click += new System.EventHandler(buttonClearW_Click);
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
			this.buttonWrite.Click += new System.EventHandler(buttonWrite_Click);
			// 
			// buttonClearR
			// 
			this.buttonClearR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonClearR.Location = new System.Drawing.Point(321, 329);
			this.buttonClearR.Name = "buttonClearR";
			this.buttonClearR.Size = new System.Drawing.Size(60, 23);
			this.buttonClearR.TabIndex = 15;
			this.buttonClearR.Text = "Clear";
			this.buttonClearR.Click += new System.EventHandler(buttonClearR_Click);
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
			this.textDataR.Text = "";
			this.textDataR.WordWrap = false;
			this.textDataR.Leave += new System.EventHandler(textDataR_Leave);
			this.textDataR.Enter += new System.EventHandler(textDataR_Enter);
			// 
			// mainMenu
			// 
			this.mainMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					 this.menuFile,
																					 this.menuHelp});
			// 
			// menuFile
			// 
			this.menuFile.Index = 0;
			this.menuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					 this.menuFileOpenW,
																					 this.menuFileSaveW,
																					 this.menuLine1,
																					 this.menuFileOpenR,
																					 this.menuFileSaveR,
																					 this.menuLine2,
																					 this.menuFileExit});
			this.menuFile.Text = "&File";
			// 
			// menuFileOpenW
			// 
			this.menuFileOpenW.Index = 0;
			this.menuFileOpenW.Text = "&Load Send Data";
			this.menuFileOpenW.Click += new System.EventHandler(menuFileOpenW_Click);
			// 
			// menuFileSaveW
			// 
			this.menuFileSaveW.Index = 1;
			this.menuFileSaveW.Text = "&Save Send Data";
			this.menuFileSaveW.Click += new System.EventHandler(menuFileSaveW_Click);
			// 
			// menuLine1
			// 
			this.menuLine1.Index = 2;
			this.menuLine1.Text = "-";
			// 
			// menuFileOpenR
			// 
			this.menuFileOpenR.Index = 3;
			this.menuFileOpenR.Text = "L&oad Receive Data";
			this.menuFileOpenR.Click += new System.EventHandler(menuFileOpenR_Click);
			// 
			// menuFileSaveR
			// 
			this.menuFileSaveR.Index = 4;
			this.menuFileSaveR.Text = "S&ave Receive Data";
			this.menuFileSaveR.Click += new System.EventHandler(menuFileSaveR_Click);
			// 
			// menuLine2
			// 
			this.menuLine2.Index = 5;
			this.menuLine2.Text = "-";
			// 
			// menuFileExit
			// 
			this.menuFileExit.Index = 6;
			this.menuFileExit.Text = "E&xit";
			this.menuFileExit.Click += new System.EventHandler(menuFileExit_Click);
			// 
			// menuHelp
			// 
			this.menuHelp.Index = 1;
			this.menuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					 this.menuHelpReadme,
																					 this.menuHelpUpdateCheck,
																					 this.menuHelpWebsite,
																					 this.menuHelpAbout});
			this.menuHelp.Text = "&Help";
			// 
			// menuHelpReadme
			// 
			this.menuHelpReadme.Index = 0;
			this.menuHelpReadme.Text = "&Readme";
			this.menuHelpReadme.Click += new System.EventHandler(menuHelpReadme_Click);
			// 
			// menuHelpUpdateCheck
			// 
			this.menuHelpUpdateCheck.Index = 1;
			this.menuHelpUpdateCheck.Text = "&Check Latest Release";
			this.menuHelpUpdateCheck.Click += new System.EventHandler(menuHelpUpdateCheck_Click);
			// 
			// menuHelpWebsite
			// 
			this.menuHelpWebsite.Index = 2;
			this.menuHelpWebsite.Text = "&Website";
			this.menuHelpWebsite.Click += new System.EventHandler(menuHelpWebsite_Click);
			// 
			// menuHelpAbout
			// 
			this.menuHelpAbout.Index = 3;
			this.menuHelpAbout.Text = "&About";
			this.menuHelpAbout.Click += new System.EventHandler(menuHelpAbout_Click);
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
			// buttonFormatW
			// 
			this.buttonFormatW.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonFormatW.Location = new System.Drawing.Point(254, 46);
			this.buttonFormatW.Name = "buttonFormatW";
			this.buttonFormatW.Size = new System.Drawing.Size(60, 23);
			this.buttonFormatW.TabIndex = 3;
			this.buttonFormatW.Text = "Format";
			this.buttonFormatW.Click += new System.EventHandler(buttonFormatW_Click);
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
			// panel1
			// 
			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left)));
			this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.checkConnect,
																				 this.labelLine1,
																				 this.label6,
																				 this.labelLine2,
																				 this.comboParity,
																				 this.label7,
																				 this.comboDataBits,
																				 this.comboStopBits,
																				 this.checkRts,
																				 this.checkDtr,
																				 this.comboHandShake,
																				 this.label1,
																				 this.labelCts,
																				 this.labelSection1,
																				 this.labelSection2,
																				 this.labelDsr,
																				 this.label2,
																				 this.label3,
																				 this.comboPort,
																				 this.label4,
																				 this.comboBaudRate,
																				 this.comboTimeOut,
																				 this.label5,
																				 this.label8,
																				 this.comboThread});
			this.panel1.Location = new System.Drawing.Point(1, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(175, 549);
			this.panel1.TabIndex = 0;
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
			// comboTimeOut
			// 
			this.comboTimeOut.BackColor = System.Drawing.SystemColors.Window;
			this.comboTimeOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboTimeOut.Location = new System.Drawing.Point(80, 250);
			this.comboTimeOut.Name = "comboTimeOut";
			this.comboTimeOut.Size = new System.Drawing.Size(77, 20);
			this.comboTimeOut.TabIndex = 16;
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
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(16, 228);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(50, 20);
			this.label10.TabIndex = 6;
			this.label10.Text = "Delimiter";
			this.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// panel2
			// 
			this.panel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left)));
			this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.buttonUpdateR,
																				 this.labelBytesR,
																				 this.checkAutoUpdateR,
																				 this.textDataR,
																				 this.buttonFormatR,
																				 this.buttonClearW,
																				 this.textDataW,
																				 this.buttonFormatW,
																				 this.comboModeW,
																				 this.buttonWrite,
																				 this.comboModeR,
																				 this.buttonClearR,
																				 this.labelSection4,
																				 this.label9,
																				 this.label12,
																				 this.labelBytesW,
																				 this.labelSection3,
																				 this.label11,
																				 this.label13,
																				 this.label10,
																				 this.comboDelimiter});
			this.panel2.Location = new System.Drawing.Point(177, 0);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(399, 549);
			this.panel2.TabIndex = 1;
			// 
			// buttonUpdateR
			// 
			this.buttonUpdateR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonUpdateR.Location = new System.Drawing.Point(122, 510);
			this.buttonUpdateR.Name = "buttonUpdateR";
			this.buttonUpdateR.Size = new System.Drawing.Size(60, 23);
			this.buttonUpdateR.TabIndex = 18;
			this.buttonUpdateR.Text = "Update";
			this.buttonUpdateR.Click += new System.EventHandler(buttonUpdateR_Click);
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
			this.checkAutoUpdateR.CheckedChanged += new System.EventHandler(checkAutoUpdateR_CheckedChanged);
			// 
			// buttonFormatR
			// 
			this.buttonFormatR.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.buttonFormatR.Location = new System.Drawing.Point(254, 329);
			this.buttonFormatR.Name = "buttonFormatR";
			this.buttonFormatR.Size = new System.Drawing.Size(60, 23);
			this.buttonFormatR.TabIndex = 14;
			this.buttonFormatR.Text = "Format";
			this.buttonFormatR.Click += new System.EventHandler(buttonFormatR_Click);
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
			// panel3
			// 
			this.panel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left)));
			this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel3.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.checkContinuous,
																				 this.labelSection5,
																				 this.label14,
																				 this.label15,
																				 this.comboMin,
																				 this.comboMax,
																				 this.label16,
																				 this.comboCondition});
			this.panel3.Location = new System.Drawing.Point(577, 0);
			this.panel3.Name = "panel3";
			this.panel3.Size = new System.Drawing.Size(175, 549);
			this.panel3.TabIndex = 2;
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
			this.checkContinuous.CheckedChanged += new System.EventHandler(checkContinuous_CheckedChanged);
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
			// comboCondition
			// 
			this.comboCondition.BackColor = System.Drawing.SystemColors.Window;
			this.comboCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboCondition.Location = new System.Drawing.Point(72, 100);
			this.comboCondition.Name = "comboCondition";
			this.comboCondition.Size = new System.Drawing.Size(85, 20);
			this.comboCondition.TabIndex = 6;
			this.comboCondition.SelectedIndexChanged += new System.EventHandler(comboCondition_SelectedIndexChanged);
			// 
			// FormMain
			// 
			this.AutoScale = false;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(754, 550);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panel3,
																		  this.panel2,
																		  this.panel1});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.MaximizeBox = false;
			this.Menu = this.mainMenu;
			this.Name = "FormMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Serial Communication Checker";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.FormMain_Closing);
			this.Load += new System.EventHandler(this.FormMain_Load);
			panel1.ResumeLayout(false);
			panel2.ResumeLayout(false);
			panel3.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// アプリケーションのメイン エントリ ポイントです。
		/// </summary>
		[STAThread]
		static void Main() 
		{
			// Runs the message loop until the form closes.
			Application.Run(new FormMain());
		}

		#region Delegate of threading
		/// <summary>
		/// Signatures used to re-enter the text helpers through Control.Invoke when they are called
		/// from the worker thread.
		/// </summary>
		private delegate void Delegate_SetControlText(System.Windows.Forms.Control target, string text);
		private delegate void Delegate_AppendText(System.Windows.Forms.TextBox target, string text);
		#endregion
		
		#region Thread Response
		/// <summary>
		/// Main send/receive loop. On each pass it processes pending UI messages, writes any queued
		/// send bytes or sleeps 1 ms, reads and displays available input, writes at most one
		/// generated byte, and refreshes the CTS/DSR labels and byte counters. It runs until
		/// _connected is cleared.
		/// </summary>
		private void beginCommLoop()
		{
			byte[]	bufferDummy		= new byte[1];
			byte[]	bufferReceived;

			// Ticks (100 ns units) needed for one byte at 10 bits per byte. At 9600 baud: 10000000
			// / 9600 = 1041 by integer division, times 10 = 10410 ticks, about 1.04 ms.
			int		onebyteMinimumTicks	= 10 * (10000000 / _comm.BaudRate);
						
			while(_connected){
				// In single-thread mode the loop runs inside the Connect click handler, so this
				// call is what keeps the window responsive and lets Send, Disconnect and Close run
				// between passes.
				Application.DoEvents();
				
				// Bytes queued by the Send button are taken and the queue emptied at once, then
				// written all at once, so a Send meanwhile (Thread ON) queues anew. The loop
				// sleeps only when there is nothing to send.
				if(_bytesWaiting_W != null) {
					byte[]	waitingBytes;
					lock(_lockWaiting_W) {
						waitingBytes	= _bytesWaiting_W;
						_bytesWaiting_W	= null;
					}
					_comm.WriteBinary(waitingBytes);
				} else {
					System.Threading.Thread.Sleep(1);
				}
				
				// _connected is tested again because a Disconnect handled during DoEvents above
				// may already have closed the port.
				if(0 < _comm.ReadBufferDataSize && _connected) {
					bufferReceived = _comm.ReadBinary();
					
					// appendText is true so the hex and decimal wrapping continues from the column
					// where the existing buffer ends.
					string	dispBuff = convertToText(bufferReceived, _mode_R, true);
					if(_autoUpdateEnabled_R) {
						appendText_OnThread(textDataR, dispBuff);
					}
					
					_sbBuff_R.Append(dispBuff);
					
					_textChanged_R = true;
					
					_bytesLen_R += getArrayLength(bufferReceived);
				}
				
				if(_enabled_LW) {
					bool	flagContinue = false;
					// Indexes follow the comboCondition items: 0 None always writes, 1 CTS-OFF, 2
					// CTS-ON, 3 DSR-OFF, 4 DSR-ON; any other index writes nothing.
					switch(_conditionIndex_LW) {
					case 0:
						flagContinue = true;
						break;
					case 1:
						if(_comm.Cts == false) {
							flagContinue = true;
						}
						break;
					case 2:
						if(_comm.Cts == true) {
							flagContinue = true;
						}
						break;
					case 3:
						if(_comm.Dsr == false) {
							flagContinue = true;
						}
						break;
					case 4:
						if(_comm.Dsr == true) {
							flagContinue = true;
						}
						break;
					}
					
					if(flagContinue) {
						// A byte is written only once the time since start exceeds wroteCount
						// times the byte time. At 9600 baud, after 100 bytes the 101st waits for
						// 1041001 ticks (about 104 ms). If the loop falls behind, or the condition
						// was false for a while, it catches up at one byte per pass, because
						// _startTicks_LW is not reset.
						if(((onebyteMinimumTicks * (long)_wroteCount_LW) + 1) <= (System.DateTime.Now.Ticks - _startTicks_LW) && _connected) {
							bufferDummy[0] = _currentValue_LW;
							
							_comm.WriteBinary(bufferDummy);
							
							_wroteCount_LW++;
							
							//countup
							if(_currentValue_LW < _maxValue_LW) {
								_currentValue_LW++;
							} else {
								_currentValue_LW = _minValue_LW;
							}
						}
					}
				}
				
				// Both helpers reach the labels through Invoke when they run on the worker thread.
				setupCommStateMonitor();
				setupCounter();
			}
		}
		#endregion

		#region Private method (Common)
		//byte[] to string
		private string convertToText(byte[] srcBytes, int destMode, bool appendText)
		{
			// Returns "" for null or empty input, so callers can pass the null buffers left by
			// Clear.
			int		bufferLength	= getArrayLength(srcBytes);
			if(bufferLength <= 0) { return ""; }
			System.Text.StringBuilder	builder	= new System.Text.StringBuilder();

			byte[]	buffer	= new byte[1];

			int		lineCnt	= 0;
			
			switch(destMode){
			case 0:
				if(appendText) {
					// A full hex line holds 16 bytes of 3 characters (48) plus "\r\n", which makes
					// 50 characters, so buffer length mod 50 gives the column already used. For
					// example, a length of 109 leaves 9, so 13 more bytes fill the line before the
					// break.
					lineCnt	= _sbBuff_R.Length % 50;
				}
				
				for(int cnt = 0; cnt < bufferLength; cnt++) {
					builder.Append(_hex[srcBytes[cnt]] + " ");
					lineCnt	+= 3;
					if(48 <= lineCnt) {
						builder.Append("\r\n");
						lineCnt = 0;
					}
				}
				break;
			case 1:
				if(appendText) {
					// Decimal uses 4 characters per byte, so 12 bytes make 48 characters and a
					// line again totals 50 with "\r\n".
					lineCnt	= _sbBuff_R.Length % 50;
				}
				
				for(int cnt = 0; cnt < bufferLength; cnt++) {
					builder.Append(_decimal[srcBytes[cnt]] + " ");
					lineCnt	+= 4;
					if(48 <= lineCnt) {
						builder.Append("\r\n");
						lineCnt = 0;
					}
				}
				break;
			case 2:
				// ASCII output has no separators or line breaks: one character per byte, taken
				// from _ascii.
				for(int cnt = 0; cnt < bufferLength; cnt++) {
					builder.Append(_ascii[srcBytes[cnt]]);
				}
				break;
			case 3:
				for(int cnt = 0; cnt < bufferLength; cnt++) {
					// The ISO and EIA modes first map the byte to an ASCII code through the code
					// converter, then show it through the same ASCII table.
					buffer[0]	= _codeConvert.ConvertToAscii(srcBytes[cnt], Telsano.ExEncoding.AwCodeType.Iso);
					builder.Append(_ascii[buffer[0]]);
				}
				break;
			case 4:
				for(int cnt = 0; cnt < bufferLength; cnt++) {
					buffer[0]	= _codeConvert.ConvertToAscii(srcBytes[cnt], Telsano.ExEncoding.AwCodeType.Eia);
					builder.Append(_ascii[buffer[0]]);
				}
				break;
			default:
				break;
			}
			
			return builder.ToString();
		}
		
		//string to byte[]
		private byte[] convertToBinary(string srcText, int srcMode)
		{
			byte[]		destBytes	= null;
			byte[]		buffer		= null;
			string[]	srcArray;
			
			int			arrayLength;
			
			string		srcTextChar;
			
			// In hex and decimal modes, line breaks become spaces, runs of spaces are collapsed
			// and the text is split into tokens. A blank text returns null. A token that does not
			// parse or exceeds 255 becomes 0, so hex "0A zz FF" gives 0A 00 FF and decimal "256"
			// gives 0.
			switch(srcMode){
			case 0:
				srcText = srcText.Trim();
				if(srcText.Length == 0) { return null; }
				srcText = srcText.Replace("\r\n", " ").Replace("\n", " ");
				// The leading Trim ensures that a doubled space is never at index 0, so testing
				// for a positive index is enough to find every remaining pair.
				while(0 < srcText.IndexOf("  ")) { srcText = srcText.Replace("  ", " "); }
				srcText = srcText.Trim();
				srcArray		= srcText.Split(' ');
				arrayLength		= getArrayLength(srcArray);
				destBytes		= new byte[arrayLength];
				
				for(int cnt = 0; cnt < arrayLength; cnt++) {
					try {
						destBytes[cnt]	= System.Convert.ToByte(srcArray[cnt], 16);
					} catch {
						destBytes[cnt] = 0;
					}
				}
				break;
			case 1:
				srcText = srcText.Trim();
				if(srcText.Length == 0) { return null; }
				srcText = srcText.Replace("\r\n", " ").Replace("\n", " ");
				while(0 < srcText.IndexOf("  ")) { srcText = srcText.Replace("  ", " "); }
				srcArray		= srcText.Split(' ');
				arrayLength		= getArrayLength(srcArray);
				destBytes		= new byte[arrayLength];
				
				for(int cnt = 0; cnt < arrayLength; cnt++) {
					try {
						destBytes[cnt]	= System.Convert.ToByte(srcArray[cnt], 10);
					} catch {
						destBytes[cnt] = 0;
					}
				}
				break;
			case 2:
				// Text modes give one byte per character. The _charNull marker becomes 0, and
				// other characters go through Encoding.ASCII, which turns characters outside ASCII
				// into '?' (0x3F).
				if(srcText.Length == 0) { return null; }
				
				arrayLength		= srcText.Length;
				destBytes		= new byte[arrayLength];

				for(int cnt = 0; cnt < arrayLength; cnt++) {
					srcTextChar		= srcText.Substring(cnt, 1);
					if(srcTextChar == _charNull) {
						destBytes[cnt] = 0;
					} else {
						buffer			= System.Text.Encoding.ASCII.GetBytes(srcTextChar);
						destBytes[cnt]	= buffer[0];
					}
				}
				break;
			case 3:
				if(srcText.Length == 0) { return null; }
				
				arrayLength		= srcText.Length;
				destBytes		= new byte[arrayLength];
				
				for(int cnt = 0; cnt < arrayLength; cnt++) {
					srcTextChar		= srcText.Substring(cnt, 1);
					if(srcTextChar == _charNull) {
						destBytes[cnt] = 0;
					} else {
						buffer			= System.Text.Encoding.ASCII.GetBytes(srcTextChar);
						// ISO and EIA first take the ASCII code of the character, then convert it
						// to the target code with the code converter.
						destBytes[cnt]	= _codeConvert.ConvertToIso(buffer[0], Telsano.ExEncoding.AwCodeType.Ascii);
					}
				}
				break;
			case 4:
				if(srcText.Length == 0) { return null; }
				
				arrayLength		= srcText.Length;
				destBytes		= new byte[arrayLength];
				
				for(int cnt = 0; cnt < arrayLength; cnt++) {
					srcTextChar		= srcText.Substring(cnt, 1);
					if(srcTextChar == _charNull) {
						destBytes[cnt] = 0;
					} else {
						buffer			= System.Text.Encoding.ASCII.GetBytes(srcTextChar);
						destBytes[cnt]	= _codeConvert.ConvertToEia(buffer[0], Telsano.ExEncoding.AwCodeType.Ascii);
					}
				}
				break;
			default:
				break;
			}
			
			return destBytes;
		}
		
		//Make data for convert
		private void setupDataForConvert()
		{
			// Fills the lookup tables, for example 255 to "FF" and 7 to "007". It depends on
			// _charNull being set first, which FormMain_Load does before calling it.
			byte[]	buffer		= new byte[1];
			
			//hex string
			for(int cnt = 0; cnt <= 255; cnt++) {
				buffer[0]	= (byte)cnt;
				_hex[cnt]	= buffer[0].ToString("X2");
			}
	
			//decimal string
			for(int cnt = 0; cnt <= 255; cnt++) {
				buffer[0]	= (byte)cnt;
				_decimal[cnt]	= buffer[0].ToString("D3");
			}
			
			//ascii string
			_ascii[0] = _charNull;
			
			// Only 1-127 get their ASCII character. 0 and 128-255 all show as _charNull, so after
			// a round trip through the ASCII view every one of them comes back as byte 0.
			for(int cnt = 1; cnt <= 127; cnt++) {
				buffer[0]	= (byte)cnt;
				_ascii[cnt]	= System.Text.Encoding.ASCII.GetString(buffer);
			}
			for(int cnt = 128; cnt <= 255; cnt++) {
				_ascii[cnt] = _charNull;
			}
		}
		#endregion
		
		#region Private method
		//setupControls
		private void setupControls()
		{
			// Fills every combo and sets its default. The defaults are index 10 "9600" baud, index
			// 4 "8" data bits and index 3 "1000" timeout. Setting SelectedIndex here already fires
			// the mode and port handlers.
			string	itemText	= "";
			
			//Port
			comboPort.Items.Clear();
			comboPort.Items.Add("----");
			// Probes COM1 to COM256 by opening and closing each one, and lists only those that
			// opened. Index 0 "----" means no port, and the "COMn" text is parsed back by the
			// Connect handler.
			for(int cnt = 1; cnt <= PORT_NUM_MAX; cnt++) {
				_comm.PortNumber = cnt;
				if(_comm.OpenPort()) {
					comboPort.Items.Add("COM" + cnt.ToString());
					_comm.ClosePort();
				}
			}
			comboPort.SelectedIndex		= 0;
			
			//Baud rate
			comboBaudRate.Items.AddRange(new object[] {
				"75", "110", "150", "300", "600", "1200", "1800", "2400", "4800", "7200",
				"9600", "14400", "19200", "38400", "56000", "57600", "115200", "128000", "256000"});
			comboBaudRate.SelectedIndex	= 10;
			
			//Data bits
			comboDataBits.Items.AddRange(new object[] {"4", "5", "6", "7", "8"});
			comboDataBits.SelectedIndex	= 4;
			
			//Parity
			comboParity.Items.AddRange(new object[] {"None", "Odd", "Even", "Mark", "Space"});
			comboParity.SelectedIndex	= 0;
			
			//Stop bits
			comboStopBits.Items.AddRange(new object[] {"1", "1.5", "2"});
			comboStopBits.SelectedIndex	= 0;
			
			//Handshake
			comboHandShake.Items.AddRange(new object[] {"None", "Xon/Xoff", "RTS/CTS", "DTR/DSR"});
			comboHandShake.SelectedIndex	= 0;
			
			//Time out
			comboTimeOut.Items.AddRange(new object[] {"100", "200", "500", "1000", "2000", "5000", "10000"});
			comboTimeOut.SelectedIndex	= 3;
			
			//Thread
			comboThread.Items.AddRange(new object[] {"OFF", "ON"});
			comboThread.SelectedIndex	= 0;
			
			//Delimiter
			comboDelimiter.Items.AddRange(new object[] {"None", "CR", "LF", "CRLF"});
			comboDelimiter.SelectedIndex	= 0;
			
			//Mode
			comboModeW.Items.AddRange(new object[] {"Binary (Hexadecimal)", "Binary (Decimal)", "Text (ASCII)"});
			// ISO and EIA modes exist only for this edition. A saved mode index of 3 or 4 in
			// another edition is out of range and makes the restore in FormMain_Load stop at that
			// point.
			if(AppValue.EditionName == "Professional Edition") {
				comboModeW.Items.AddRange(new object[] {"Text (ISO)", "Text (EIA)"});
			}
			comboModeW.SelectedIndex	= 0;
			
			comboModeR.Items.AddRange(new object[] {"Binary (Hexadecimal)", "Binary (Decimal)", "Text (ASCII)"});
			if(AppValue.EditionName == "Professional Edition") {
				comboModeR.Items.AddRange(new object[] {"Text (ISO)", "Text (EIA)"});
			}
			comboModeR.SelectedIndex	= 0;
			
			//Min / Max
			for(int cnt = 0; cnt < PORT_NUM_MAX; cnt++) {
				itemText	= "0x" + cnt.ToString("X2") + " (" + cnt.ToString("000") + ")";
				comboMin.Items.Add(itemText);
				comboMax.Items.Add(itemText);
			}
			comboMin.SelectedIndex		= 0;
			comboMax.SelectedIndex		= 255;
			
			//Condition
			comboCondition.Items.AddRange(new object[] {"None", "CTS-OFF", "CTS- ON", "DSR-OFF", "DSR- ON"});
			comboCondition.SelectedIndex	= 0;
			
			//Font of data
			System.Drawing.Font	fontData	= new System.Drawing.Font("Courier New", 9f);
			textDataW.Font	= fontData;
			textDataR.Font	= fontData;
		}

		//setupCommStateMonitor
		private void setupCommStateMonitor()
		{
			// Reads CTS and DSR from the port object and writes the labels through the
			// thread-aware helper, so the UI thread and the worker loop can both call it.
			if(_comm == null ) { return; }
			
			string	sText;
			if(_comm.Cts) {
				sText = "CTS- ON";
			} else {
				sText = "CTS-OFF";
			}
			setControlText_OnThread(labelCts, sText);

			if(_comm.Dsr) {
				sText = "DSR- ON";
			} else {
				sText = "DSR-OFF";
			}
			setControlText_OnThread(labelDsr, sText);
		}

		//setupCounter
		private void setupCounter()
		{
			// Formats with thousands separators, for example 12345 becomes "12,345".
			setControlText_OnThread(labelBytesW, _bytesLen_W.ToString("#,##0"));
			setControlText_OnThread(labelBytesR, _bytesLen_R.ToString("#,##0"));
		}

		//getNewLengthArray
		private byte[] getNewLengthArray(byte[] targetArray, int newLength)
		{
			// Returns a new array of newLength that is truncated or zero-padded, for example
			// [1,2,3] to 5 gives [1,2,3,0,0]. The input array is left as it is, and callers fill
			// the padding.
			byte[]	destArray = new byte[newLength];
			
			if(targetArray.Length <= newLength) {
				System.Array.Copy(targetArray, destArray, targetArray.Length);
			} else {
				System.Array.Copy(targetArray, destArray, newLength);
			}
			return destArray;
		}

		//getArrayLength
		private int getArrayLength(byte[] targetArray)
		{
			// Null counts as length 0, which lets callers treat a cleared buffer as empty.
			if(targetArray == null) { return 0; }
			return targetArray.Length;
		}

		//getArrayLength
		private int getArrayLength(string[] targetArray)
		{
			if(targetArray == null) { return 0; }
			return targetArray.Length;
		}
		
		// setControlText
		private void setControlText_OnThread(System.Windows.Forms.Control target, string text)
		{
			// When it is called off the UI thread, it calls itself again through Invoke, which
			// blocks until the UI thread has set the text. Update repaints at once, which
			// single-thread mode needs because the loop keeps the UI thread busy.
			if(target.InvokeRequired) {
				Delegate_SetControlText callback = new Delegate_SetControlText(setControlText_OnThread);
				this.Invoke(callback, new object[]{target, text});
			} else {
				target.Text = text;
				target.Update();
			}
		}

		// appendText
		private void appendText_OnThread(System.Windows.Forms.TextBox target, string text)
		{
			// Same marshaling as setControlText_OnThread, but it appends to the text box instead
			// of replacing its text.
			if(target.InvokeRequired) {
				Delegate_AppendText callback = new Delegate_AppendText(appendText_OnThread);
				this.Invoke(callback, new object[]{target, text});
			} else {
				target.AppendText(text);
			}
		}
		#endregion
		
		#region Event operation of FormMain
		/// <summary>
		/// The order matters: fonts, then the _charNull marker, port probing and defaults, restored
		/// settings, the monitor labels, the lookup tables, and last the license check.
		/// </summary>
		private void FormMain_Load(object sender, System.EventArgs e)
		{
			//Rehearsal create fonts
			_fontRegular	= new System.Drawing.Font(this.Font.Name, this.Font.Size, System.Drawing.FontStyle.Regular);
			_fontBold		= new System.Drawing.Font(this.Font.Name, this.Font.Size, System.Drawing.FontStyle.Bold);
			
			//Get on moji
			_charNull		= System.Convert.ToString('\u0080');
			
			//Setup controls
			setupControls();

			try {
				// The port index is restored by position, so it can point to a different COM port
				// if the available ports have changed. One beyond this start's list, such as a
				// removed adapter, leaves "----" selected, so the settings after it are restored.
				int		portIndex				= int.Parse(_ini.GetValue(ini.User, ini.Port, 			"0"));
				// A value that does not parse, or an index out of range for any later combo,
				// throws, and the empty catch keeps the defaults from setupControls for that combo
				// and all after it.
				if(portIndex < comboPort.Items.Count) { comboPort.SelectedIndex = portIndex; }
				comboBaudRate.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.BaudRate,		"10"));
				comboDataBits.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.DataBits,		"4"));
				comboParity.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.Parity, 		"0"));
				comboStopBits.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.StopBits, 		"0"));
				comboHandShake.SelectedIndex	= int.Parse(_ini.GetValue(ini.User, ini.Handshaking, 	"0"));
				comboTimeOut.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.TimeOut, 		"3"));
				comboThread.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.Thread, 		"0"));
				comboDelimiter.SelectedIndex	= int.Parse(_ini.GetValue(ini.User, ini.Delimiter,		"0"));
				comboModeW.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.ModeW, 			"0"));
				comboModeR.SelectedIndex		= int.Parse(_ini.GetValue(ini.User, ini.ModeR, 			"0"));
				comboMin.SelectedIndex			= int.Parse(_ini.GetValue(ini.User, ini.Min, 			"0"));
				comboMax.SelectedIndex			= int.Parse(_ini.GetValue(ini.User, ini.Max, 			"255"));
				comboCondition.SelectedIndex	= int.Parse(_ini.GetValue(ini.User, ini.Condition, 		"0"));
			} catch {}
			
			//Setup state
			setupCommStateMonitor();
			
			//Make data for convert
			setupDataForConvert();
			
			// The dialog appears whenever the stored key differs from the built-in one. Yes stores
			// the key so the dialog does not return, Cancel closes the program, and any other
			// result continues without storing it, so the dialog appears again at the next start.
			string	ini_key_license = _ini.GetValue(ini.User, ini.LicenseKey , "");
			if(ini_key_license != AppValue.LicenseKey) {
				FormDlgLicense	dlg	= new FormDlgLicense(AppValue.LicenseKey);
				System.Windows.Forms.DialogResult result	= dlg.ShowDialog(this);
				switch(result){
				case DialogResult.Yes:
					_ini.WriteValue(ini.User, ini.LicenseKey,	AppValue.LicenseKey);
					break;
				case DialogResult.Cancel:
					_immediateCloseRequested	= true;
					// Close once Load has returned (Mono fails on a Close inside Load).
					// _immediateCloseRequested skips the confirmation in FormMain_Closing.
					this.BeginInvoke(new MethodInvoker(this.Close));
					break;
				default:
					break;
				}
			}
		}
		
		/// <summary>
		/// Asks for confirmation unless a close was already requested, stops the connection and
		/// saves every combo index.
		/// </summary>
		private void FormMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(_immediateCloseRequested == true) { } else {
				System.Windows.Forms.DialogResult result;
				result = System.Windows.Forms.MessageBox.Show(
					"Do you permit of closing this software?    ", 
					"Confirmation", 
					MessageBoxButtons.OKCancel, 
					MessageBoxIcon.Information
				);
				if(result == System.Windows.Forms.DialogResult.Cancel) {
					e.Cancel = true;
					return;
				}
			}
			
			// Under Mono a close inside the Thread OFF loop's DoEvents loses its quit message and
			// the program never ends: the loop is stopped and Connect's handler closes again.
			if(_connected && _threadBCL == null) {
				_immediateCloseRequested	= true;
				e.Cancel	= true;
			}
			
			// Unchecking runs checkConnect_CheckedChanged, which clears _connected, closes the
			// port and, in Thread ON mode, aborts and joins the worker. In single-thread mode the
			// close was cancelled above, so the settings are saved again on the second Close.
			checkConnect.Checked	= false;
			
			// Indexes are saved rather than texts, and FormMain_Load restores them by position.
			_ini.WriteValue(ini.User, ini.Port, comboPort.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.BaudRate, comboBaudRate.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.DataBits, comboDataBits.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Parity, comboParity.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.StopBits, comboStopBits.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Handshaking, comboHandShake.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.TimeOut, comboTimeOut.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Thread, comboThread.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Delimiter, comboDelimiter.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.ModeW, comboModeW.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.ModeR, comboModeR.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Min, comboMin.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Max, comboMax.SelectedIndex.ToString());
			_ini.WriteValue(ini.User, ini.Condition, comboCondition.SelectedIndex.ToString());
		}
		#endregion
		
		#region Event operation of MenuBar
		/// <summary>
		/// Loads the whole file as raw bytes into the send buffer and shows them in the current
		/// send mode.
		/// </summary>
		private void menuFileOpenW_Click(object sender, System.EventArgs e)
		{
			string	filter		= "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";
			string	filename	= Telsano.IO.AwFileDialog.GetOpenFileName("Load Send Data", "", filter);
			
			// Repaints the area left by the file dialog before the possibly slow load.
			this.Update();
			
			//Cancel
			if(filename == "") { return; }

			System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;
			
			//Stream
			System.IO.FileStream	fStream;
			try {
				fStream		= new System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read);
			}catch {
				// A file that cannot be opened, for example because it is locked, shows a message.
				System.Windows.Forms.MessageBox.Show("Cannot load this file.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			System.IO.BinaryReader	bReader		= new System.IO.BinaryReader(fStream);
			
			//read
			byte[]	dLoadData	= new byte[fStream.Length];
			bReader.Read(dLoadData, 0, (int)fStream.Length);
			
			//Close
			bReader.Close();
			fStream.Close();
			
			//dispose
			bReader = null;
			fStream = null;
			System.GC.Collect();
			
			_bytesMain_W		= dLoadData;
			_bytesLen_W			= getArrayLength(dLoadData);
			
			textDataW.Clear();
			textDataW.Text	= convertToText(_bytesMain_W, comboModeW.SelectedIndex, false);
			
			//Count
			setupCounter();
			
			System.Windows.Forms.Cursor.Current	= Cursors.Default;
		}

		/// <summary>
		/// Like the send loader, but it also rebuilds _sbBuff_R from the shown text, so Update and
		/// Auto Update show the loaded data and not older received text.
		/// </summary>
		private void menuFileOpenR_Click(object sender, System.EventArgs e)
		{
			string	filter		= "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";
			string	filename	= Telsano.IO.AwFileDialog.GetOpenFileName("Load Receive Data", "", filter);
			
			this.Update();
			
			//Cancel
			if(filename == "") { return; }

			System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;
			
			//Stream
			System.IO.FileStream	fStream;
			try {
				fStream		= new System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read);
			}catch {
				// A file that cannot be opened, for example because it is locked, shows a message.
				System.Windows.Forms.MessageBox.Show("Cannot load this file.    ", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			System.IO.BinaryReader	bReader		= new System.IO.BinaryReader(fStream);
			
			//read
			byte[]	dLoadData	= new byte[fStream.Length];
			bReader.Read(dLoadData, 0, (int)fStream.Length);
			
			//Close
			bReader.Close();
			fStream.Close();
			
			//dispose
			bReader = null;
			fStream = null;
			System.GC.Collect();
			
			_bytesMain_R		= dLoadData;
			_bytesLen_R			= getArrayLength(dLoadData);
			
			textDataR.Clear();
			textDataR.Text	= convertToText(_bytesMain_R, comboModeR.SelectedIndex, false);
			
			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);
			
			//Count
			setupCounter();
			
			System.Windows.Forms.Cursor.Current	= Cursors.Default;
		}

		private void menuFileSaveW_Click(object sender, System.EventArgs e)
		{
			// Formats first, so the saved bytes come from the current text, including edits not
			// yet parsed.
			buttonFormatW_Click(null, null);

			string	filter		= "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";
			string	filename	= Telsano.IO.AwFileDialog.GetSaveFileName("Save Send Data", "", "", filter);
			
			this.Update();
			
			//Cancel
			if(filename == "") { return; }

			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			
			//Stream
			System.IO.FileStream	fStream		= null;
			System.IO.BinaryWriter	bWriter		= null;
			
			try {
				// Create overwrites an existing file and CreateNew makes a new one. An empty
				// buffer (null) writes an empty file.
				if(System.IO.File.Exists(filename)){
					fStream = new System.IO.FileStream(filename, 
						System.IO.FileMode.Create, System.IO.FileAccess.Write);
				} else {
					fStream = new System.IO.FileStream(filename, 
						System.IO.FileMode.CreateNew, System.IO.FileAccess.Write);
				}
			}catch {
				string	dlgMsg = "Cannot save as this filename.    ";
				
				System.Windows.Forms.MessageBox.Show(
					dlgMsg, 
					"Confirmation", 
					MessageBoxButtons.OK, 
					MessageBoxIcon.Information
				);
				return;
			}
			
			bWriter = new System.IO.BinaryWriter(fStream);
			
			//write
			if(_bytesMain_W != null) {
				bWriter.Write(_bytesMain_W);
			}
			
			//Close
			bWriter.Close();
			fStream.Close();
			
			//dispose
			bWriter = null;
			fStream = null;
			System.GC.Collect();
			
			System.Windows.Forms.Cursor.Current = Cursors.Default;
			
			string	dlgMsg2 = "Saved send data.    ";
			
			System.Windows.Forms.MessageBox.Show(
				dlgMsg2, 
				"Confirmation", 
				MessageBoxButtons.OK, 
				MessageBoxIcon.Information
			);
		}

		private void menuFileSaveR_Click(object sender, System.EventArgs e)
		{
			// As with the send data, the receive text is parsed back to bytes before saving, and
			// the save writes those bytes.
			buttonFormatR_Click(null, null);

			string	filter		= "Binary files (*.bin)|*.bin|Data files (*.dat)|*.dat|Text files (*.txt)|*.txt|All files (*.*)|*.*";
			string	filename	= Telsano.IO.AwFileDialog.GetSaveFileName("Save Receive Data", "", "", filter);
			
			this.Update();
			
			//Cancel
			if(filename == "") { return; }

			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			
			//Stream
			System.IO.FileStream	fStream		= null;
			System.IO.BinaryWriter	bWriter		= null;
			
			try {
				if(System.IO.File.Exists(filename)){
					fStream = new System.IO.FileStream(filename, 
						System.IO.FileMode.Create, System.IO.FileAccess.Write);
				} else {
					fStream = new System.IO.FileStream(filename, 
						System.IO.FileMode.CreateNew, System.IO.FileAccess.Write);
				}
			}catch {
				string	dlgMsg = "Cannot save as this filename.    ";
				
				System.Windows.Forms.MessageBox.Show(
					dlgMsg, 
					"Confirmation", 
					MessageBoxButtons.OK, 
					MessageBoxIcon.Information
				);
				return;
			}
			
			bWriter = new System.IO.BinaryWriter(fStream);
			
			//write
			if(_bytesMain_R != null) {
				bWriter.Write(_bytesMain_R);
			}
			
			//Close
			bWriter.Close();
			fStream.Close();
			
			//dispose
			bWriter = null;
			fStream = null;
			System.GC.Collect();
			
			System.Windows.Forms.Cursor.Current = Cursors.Default;
			
			string	dlgMsg2 = "Saved receive data.    ";
			
			System.Windows.Forms.MessageBox.Show(
				dlgMsg2, 
				"Confirmation", 
				MessageBoxButtons.OK, 
				MessageBoxIcon.Information
			);
		}

		private void menuFileExit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void menuHelpReadme_Click(object sender, System.EventArgs e)
		{
			try {
				// Opens the readme in the startup folder with the shell's associated program, and
				// shows a message if that fails.
				System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath + "\\Readme_En.txt");
			} catch {
				string	dlgMsg = "Readme file is not found.    ";
				
				System.Windows.Forms.MessageBox.Show(
					dlgMsg, 
					"Confirmation", 
					MessageBoxButtons.OK, 
					MessageBoxIcon.Information
				);
				return;
			}
		}

		/// <summary>
		/// Downloads a small ini-format file named after UpdateCheckId into the startup folder. It
		/// reads Date, Version, URL and Message from its Data section and compares Version with the
		/// running ProductVersion. Any failure on the way, such as the network, an empty or invalid
		/// Version, or a file error, ends in the "Can not confirm" message.
		/// </summary>
		private void menuHelpUpdateCheck_Click(object sender, System.EventArgs e)
		{
			string	text;
			string	tmpFileName, tmpFilePath, url;

			tmpFileName = AppValue.UpdateCheckId.ToString().ToLower() + ".txt";
			tmpFilePath	= System.Windows.Forms.Application.StartupPath + "\\" + tmpFileName;
			url = "http://www.vendor.example/en/update/" + tmpFileName;

			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			
			//remove
			System.IO.File.Delete(tmpFilePath);
			
			//communication
			try {
				System.Net.HttpWebRequest	httpReq		= (System.Net.HttpWebRequest)System.Net.WebRequest.Create(url);
				System.Net.HttpWebResponse	httpRes		= (System.Net.HttpWebResponse)httpReq.GetResponse();
				
				// using closes the response and the file also when the download fails, so the
				// file can be deleted below.
				int		b;
				using(System.IO.Stream			resStream	= httpRes.GetResponseStream())
				using(System.IO.FileStream		tmpFile		= new System.IO.FileStream(tmpFilePath, 
					System.IO.FileMode.Create, 
					System.IO.FileAccess.Write
				)) {
					while(true) {
						b = resStream.ReadByte();
						if(b == -1) { break; }
						tmpFile.WriteByte(System.Convert.ToByte(b));
					}
				}
				
				Telsano.Setting.AwIni	updateIni	= new Telsano.Setting.AwIni(tmpFilePath);
				string	latestDate		= updateIni.GetValue("Data", "Date", "");
				string	latestVersion	= updateIni.GetValue("Data", "Version", "");
				string	latestUrl		= updateIni.GetValue("Data", "URL", "");
				string	latestMsg		= updateIni.GetValue("Data", "Message", "");
				
				System.Version		appVer1			= new System.Version(System.Windows.Forms.Application.ProductVersion);
				System.Version		appVer2			= new System.Version(latestVersion);
				
				int		vc	= appVer1.CompareTo(appVer2);
				if(0 <= vc) {
					text = "This software is the latest.      ";
					
					System.Windows.Forms.MessageBox.Show(
						text, 
						"Confirmation", 
						MessageBoxButtons.OK, 
						MessageBoxIcon.Information
					);
				} else {
					text = "The latest release was found.      \r\n\r\n";
					text = text + "Updated Date: " + latestDate + "\r\n";
					text = text + "Latest Version: " + appVer2.ToString();
					
					if(latestMsg != "") {
						text += "\r\n\r\n";
						text += latestMsg;
					}
					
					if(latestUrl != "") {
						text += "\r\n\r\n";
						text += "Do you download?      ";
						
						System.Windows.Forms.DialogResult	result;
						result = System.Windows.Forms.MessageBox.Show(
							text, 
							"Confirmation", 
							MessageBoxButtons.YesNo, 
							MessageBoxIcon.Information
						);
						if(result == System.Windows.Forms.DialogResult.Yes) {
							try {
								string	lowerUrl	= latestUrl.ToLower();
								// Only http and https addresses are handed to the shell, checked
								// without case by lowering the text first; anything else is
								// ignored after Yes.
								if(lowerUrl.StartsWith("http://") || lowerUrl.StartsWith("https://")) {
									System.Diagnostics.Process.Start(latestUrl);
								}
							}catch{
							}
						}
					} else {
						System.Windows.Forms.MessageBox.Show(
							text, 
							"Confirmation", 
							MessageBoxButtons.OK, 
							MessageBoxIcon.Information
						);
					}
				}
			} catch {
				text = "Can not confirm the latest release.      \r\n";
				System.Windows.Forms.MessageBox.Show(
					text, 
					"Confirmation", 
					MessageBoxButtons.OK, 
					MessageBoxIcon.Information
				);
			}
			
			System.IO.File.Delete(tmpFilePath);

			System.Windows.Forms.Cursor.Current = Cursors.Default;
		}
		
		private void menuHelpWebsite_Click(object sender, System.EventArgs e)
		{
			try {
				// Opens the site in the default browser and ignores any error.
				System.Diagnostics.Process.Start("http://www.vendor.example/en/");
			}catch{
			}
		}
		
		private void menuHelpAbout_Click(object sender, System.EventArgs e)
		{
			FormDlgAbout	dlg	= new FormDlgAbout();
			dlg.ShowDialog(this);
		}
		#endregion
		
		#region Event operation of Main
		/// <summary>
		/// Normalizes the send text by parsing it to bytes and showing them again. In hex mode, "a
		/// 1\r\nff" becomes bytes 0A 01 FF and is shown as "0A 01 FF ". It also updates the
		/// counter, clears the changed flag and moves the caret to the start.
		/// </summary>
		private void buttonFormatW_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;
			
			_bytesMain_W	= convertToBinary(
				textDataW.Text, 
				comboModeW.SelectedIndex
			);
			_bytesLen_W		= getArrayLength(_bytesMain_W);
			
			textDataW.Clear();
			textDataW.Text	= convertToText(
				_bytesMain_W, 
				comboModeW.SelectedIndex, 
				false
			);
			
			textDataW.SelectionStart	= 0;
			textDataW.SelectionLength	= 0;
			
			setupCounter();
			
			_textChanged_W	= false;
			
			System.Windows.Forms.Cursor.Current	= Cursors.Default;
		}
		/// <summary>
		/// Same as the send format, but it also rebuilds _sbBuff_R from the new text so later
		/// appends and updates start from the formatted data.
		/// </summary>
		private void buttonFormatR_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;

			_bytesMain_R	= convertToBinary(
				textDataR.Text, 
				comboModeR.SelectedIndex
			);
			_bytesLen_R		= getArrayLength(_bytesMain_R);
			
			textDataR.Clear();
			textDataR.Text	= convertToText(
				_bytesMain_R, 
				comboModeR.SelectedIndex, 
				false
			);
			
			textDataR.SelectionStart	= 0;
			textDataR.SelectionLength	= 0;
			
			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);
			
			setupCounter();
			
			_textChanged_R	= false;
			
			System.Windows.Forms.Cursor.Current	= Cursors.Default;
		}

		/// <summary>
		/// Empties the send bytes and the text, and clears the port's write buffer.
		/// </summary>
		private void buttonClearW_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			
			_bytesMain_W	= null;
			_bytesLen_W		= 0;
			
			textDataW.Clear();
			
			_comm.ClearWriteBuffer();
			
			setupCounter();
			
			System.Windows.Forms.Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Empties the received bytes, text and buffer, and clears the port's read buffer.
		/// </summary>
		private void buttonClearR_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			
			_bytesMain_R	= null;
			_bytesLen_R		= 0;
			
			textDataR.Clear();
			
			_sbBuff_R.Length = 0;
			
			_comm.ClearReadBuffer();
			
			setupCounter();
			
			System.Windows.Forms.Cursor.Current = Cursors.Default;
		}
		
		/// <summary>
		/// Queues the last parsed send bytes, with an optional delimiter, for the loop to write. An
		/// empty buffer sends nothing.
		/// </summary>
		private void buttonWrite_Click(object sender, System.EventArgs e)
		{
			if(getArrayLength(_bytesMain_W) == 0) { return; }
			
			byte[]	sendBytes		= _bytesMain_W;
			int		sendBytesLength		= getArrayLength(sendBytes);
			// Delimiter indexes follow comboDelimiter: 1 adds CR (13), 2 adds LF (10), 3 adds CR
			// LF. For example, 41 42 with CRLF becomes 41 42 0D 0A; getNewLengthArray makes a
			// copy, so _bytesMain_W keeps no delimiter.
			switch(comboDelimiter.SelectedIndex) {
			case 1:
				sendBytes			= getNewLengthArray(sendBytes, sendBytesLength + 1);
				sendBytes[sendBytesLength]		= 13;
				break;
			case 2:
				sendBytes			= getNewLengthArray(sendBytes, sendBytesLength + 1);
				sendBytes[sendBytesLength]		= 10;
				break;
			case 3:
				sendBytes			= getNewLengthArray(sendBytes, sendBytesLength + 2);
				sendBytes[sendBytesLength]		= 13;
				sendBytes[sendBytesLength + 1]	= 10;
				break;
			default:
				break;
			}
			
			//Wait
			lock(_lockWaiting_W) {
				if(_bytesWaiting_W == null) {
					_bytesWaiting_W = sendBytes;
				} else {
					int		waitingLength	= getArrayLength(_bytesWaiting_W);
					_bytesWaiting_W	= getNewLengthArray(_bytesWaiting_W, waitingLength + getArrayLength(sendBytes));
					sendBytes.CopyTo(_bytesWaiting_W, waitingLength);
				}
			}
		}
		
		private void buttonUpdateR_Click(object sender, System.EventArgs e)
		{
			// Shows the whole received buffer when auto update is off.
			textDataR.Text = _sbBuff_R.ToString();
		}

		/// <summary>
		/// Turning auto update on replaces the text with the full buffer so that the loop's appends
		/// continue from it. The Update button is enabled only while auto update is off.
		/// </summary>
		private void checkAutoUpdateR_CheckedChanged(object sender, System.EventArgs e)
		{
			if(checkAutoUpdateR.Checked) {
				checkAutoUpdateR.Font = _fontBold;
			} else {
				checkAutoUpdateR.Font = _fontRegular;
			}

			_autoUpdateEnabled_R	= checkAutoUpdateR.Checked;
			
			textDataR.Text = _sbBuff_R.ToString();
			
			buttonUpdateR.Enabled	= !checkAutoUpdateR.Checked;
		}

		private void checkContinuous_CheckedChanged(object sender, System.EventArgs e)
		{
			if(checkContinuous.Checked) {
				checkContinuous.Font = _fontBold;
			} else {
				checkContinuous.Font = _fontRegular;
			}

			// The combo index is the byte value, as listed in setupControls.
			byte	min	= (byte)comboMin.SelectedIndex;
			byte	max	= (byte)comboMax.SelectedIndex;

			if(checkContinuous.Checked) {
				// Starting resets the pacing counters and locks the range and condition combos.
				// With min above max, for example 0x80 and 0x10, a message is shown and the box
				// unchecks itself. That re-enters this handler with Checked false, which
				// re-enables the combos, and _enabled_LW ends false.
				if(min <= max) {
					comboMin.Enabled		= false;
					comboMax.Enabled		= false;
					comboCondition.Enabled	= false;
					
					_minValue_LW	= min;
					_maxValue_LW	= max;
					_currentValue_LW= min;
					
					_startTicks_LW	= System.DateTime.Now.Ticks;
					_wroteCount_LW	= 0;
				} else {
					string	dlgMsg = "The relation between the minimum value and maximum value is not right.    ";
					System.Windows.Forms.MessageBox.Show(
						dlgMsg, 
						"Confirmation", 
						MessageBoxButtons.OK, 
						MessageBoxIcon.Information
					);
					
					checkContinuous.Checked	= false;
				}
			} else {
				comboMin.Enabled		= true;
				comboMax.Enabled		= true;
				comboCondition.Enabled	= true;
			}
			
			_enabled_LW	= checkContinuous.Checked;
		}

		/// <summary>
		/// Opens or closes the port according to the check state, and locks or unlocks the settings
		/// to match.
		/// </summary>
		private void checkConnect_CheckedChanged(object sender, System.EventArgs e)
		{
			if(checkConnect.Checked) {
				checkConnect.Font = _fontBold;
			} else {
				checkConnect.Font = _fontRegular;
			}

			if(checkConnect.Checked) { //start connect
				//setting items
				string		buffer	= comboPort.Text;
				// The port number comes from the item text, for example "COM12" gives 12. Data
				// bits use the parsed value, while parity, stop bits and handshake use the combo
				// index as the enum value.
				_comm.PortNumber	= int.Parse(buffer.Substring(3));
				_comm.BaudRate		= int.Parse(comboBaudRate.Text);
				_comm.DataBits		= (Telsano.Comm.AwDataBits)byte.Parse(comboDataBits.Text);
				_comm.Parity		= (Telsano.Comm.AwParity)comboParity.SelectedIndex;
				_comm.StopBits		= (Telsano.Comm.AwStopBits)comboStopBits.SelectedIndex;
				_comm.Handshake		= (Telsano.Comm.AwHandshake)comboHandShake.SelectedIndex;
				_comm.TimeOut		= int.Parse(comboTimeOut.Text);
				
				//start to communication
				bool	isOk = _comm.OpenPort();
				if(isOk) {
					_connected = true;
					
					// The current RTS and DTR toggle states are applied to the newly opened port.
					_comm.Rts			= checkRts.Checked;
					_comm.Dtr			= checkDtr.Checked;
					
					menuFileOpenW.Enabled	= false;
					menuFileOpenR.Enabled	= false;
					menuFileSaveW.Enabled	= false;
					menuFileSaveR.Enabled	= false;
					
					comboPort.Enabled		= false;
					comboBaudRate.Enabled	= false;
					comboDataBits.Enabled	= false;
					comboParity.Enabled		= false;
					comboStopBits.Enabled	= false;
					comboHandShake.Enabled	= false;
					comboTimeOut.Enabled	= false;
					comboThread.Enabled		= false;
					
					// The receive mode and Format are locked while connected, because the loop
					// keeps appending text in the current mode.
					comboModeR.Enabled		= false;
					buttonFormatR.Enabled	= false;

					buttonWrite.Enabled		= true;
					checkContinuous.Enabled		= true;
					
					checkAutoUpdateR.Checked	= true;
					
					_comm.ClearWriteBuffer();
					_comm.ClearReadBuffer();
					
					//comm loop start
					if(comboThread.SelectedIndex == 1) {
						//multi threads
						_threadBCL	= new System.Threading.Thread(new System.Threading.ThreadStart(beginCommLoop));
						_threadBCL.Start();
					} else {
						//single thread
						beginCommLoop();
						// A close asked for inside the loop is done here, once its DoEvents has returned.
						if(_immediateCloseRequested) { this.Close(); }
					}
				} else {
					// When the port does not open, unchecking re-enters this handler. Its close
					// branch does nothing, because _connected is already false and no worker
					// exists.
					_connected = false;
					
					checkConnect.Checked		= false;
					checkContinuous.Checked		= false;
				}
			} else { //close connect
				if(_connected) {
					_connected = false;
					
					_comm.ClosePort();
		
					menuFileOpenW.Enabled	= true;
					menuFileOpenR.Enabled	= true;
					menuFileSaveW.Enabled	= true;
					menuFileSaveR.Enabled	= true;
					
					comboPort.Enabled		= true;
					comboBaudRate.Enabled	= true;
					comboDataBits.Enabled	= true;
					comboParity.Enabled		= true;
					comboStopBits.Enabled	= true;
					comboHandShake.Enabled	= true;
					comboTimeOut.Enabled	= true;
					comboThread.Enabled		= true;
					
					comboModeR.Enabled		= true;
					buttonFormatR.Enabled	= true;

					buttonWrite.Enabled		= false;
					checkContinuous.Enabled		= false;
					checkContinuous.Checked		= false;
					
					checkAutoUpdateR.Checked	= false;
				}
				
				// Runs also when the port was never opened; it only stops a worker thread that
				// exists.
				if(_threadBCL != null) {
					_threadBCL.Abort();
					_threadBCL.Join();
					_threadBCL = null;
				}
			}
			setupCommStateMonitor();
		}
		
		/// <summary>
		/// Sets RTS on the port at once. The toggle is enabled whenever a port is selected, so it
		/// also runs while disconnected.
		/// </summary>
		private void checkRts_CheckedChanged(object sender, System.EventArgs e)
		{
			if(checkRts.Checked) {
				checkRts.Font = _fontBold;
			} else {
				checkRts.Font = _fontRegular;
			}
			_comm.Rts = checkRts.Checked;
			setupCommStateMonitor();
		}

		/// <summary>
		/// Sets DTR on the port in the same way as RTS, then refreshes the CTS and DSR labels.
		/// </summary>
		private void checkDtr_CheckedChanged(object sender, System.EventArgs e)
		{
			if(checkDtr.Checked) {
				checkDtr.Font = _fontBold;
			} else {
				checkDtr.Font = _fontRegular;
			}
			_comm.Dtr = checkDtr.Checked;
			setupCommStateMonitor();
		}

		private void comboPort_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			bool	isEnabled;
			// Index 0 is "----", which disables Connect, RTS and DTR until a real port is chosen.
			if(0 < comboPort.SelectedIndex) {
				isEnabled = true;
			} else {
				isEnabled = false;
			}
			checkConnect.Enabled	= isEnabled;
			checkRts.Enabled		= isEnabled;
			checkDtr.Enabled		= isEnabled;
		}

		private void comboModeW_Enter(object sender, System.EventArgs e)
		{
			// Runs before the mode changes, while SelectedIndex still holds the old mode, so
			// edited text is parsed with the mode it was typed in.
			if(_textChanged_W) {
				System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;
				_bytesMain_W = convertToBinary(
					textDataW.Text, 
					comboModeW.SelectedIndex
				);
				_textChanged_W	= false;
				
				System.Windows.Forms.Cursor.Current	= Cursors.Default;
			}
		}

		/// <summary>
		/// Shows the same bytes in the new mode. For example, hex "41 42" becomes "AB" after
		/// switching to ASCII.
		/// </summary>
		private void comboModeW_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;
			
			_mode_W = comboModeW.SelectedIndex;
			
			textDataW.Clear();
			textDataW.Text	= convertToText(
								_bytesMain_W, 
								_mode_W, 
								false
							);
							
			System.Windows.Forms.Cursor.Current	= Cursors.Default;
		}

		private void comboModeR_Enter(object sender, System.EventArgs e)
		{
			// As with the send mode, received or edited text is parsed with the old mode before
			// the receive mode changes.
			if(_textChanged_R) {
				System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;
				_bytesMain_R = convertToBinary(
					textDataR.Text, 
					comboModeR.SelectedIndex
				);
				_textChanged_R	= false;

				System.Windows.Forms.Cursor.Current	= Cursors.Default;
			}
		}
		
		/// <summary>
		/// Also rebuilds _sbBuff_R, so the buffer and later appends use the new mode's layout.
		/// </summary>
		private void comboModeR_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			System.Windows.Forms.Cursor.Current	= Cursors.WaitCursor;

			_mode_R = comboModeR.SelectedIndex;
			
			textDataR.Clear();
			textDataR.Text	= convertToText(
								_bytesMain_R, 
								_mode_R, 
								false
							);
			
			_sbBuff_R.Length = 0;
			_sbBuff_R.Append(textDataR.Text);
							
			System.Windows.Forms.Cursor.Current	= Cursors.Default;
		}

		private void comboCondition_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Copies the index into a field so the loop can read it without touching the control.
			_conditionIndex_LW = comboCondition.SelectedIndex;
		}
		
		private void textDataW_Enter(object sender, System.EventArgs e)
		{
			_compareText_W	= textDataW.Text;
		}
		
		private void textDataW_Leave(object sender, System.EventArgs e)
		{
			// Re-parses only when the text changed since Enter, and updates the counter.
			if(_compareText_W != textDataW.Text) {
				_bytesMain_W	= convertToBinary(
					textDataW.Text, 
					comboModeW.SelectedIndex
				);
				_bytesLen_W		= getArrayLength(_bytesMain_W);
				
				setupCounter();
				
				_textChanged_W	= false;
			}
		}
		
		private void textDataR_Enter(object sender, System.EventArgs e)
		{
			// While connected with auto update on, focus is moved to the Auto Update button so the
			// user cannot edit text that the loop is appending to. Leave then returns early for
			// the same state.
			if(_connected && checkAutoUpdateR.Checked) {
				checkAutoUpdateR.Focus();
			} else {
				_compareText_R	= textDataR.Text;
			}
		}
		
		private void textDataR_Leave(object sender, System.EventArgs e)
		{
			if(_connected && checkAutoUpdateR.Checked) { return; }
			
			// Outside live auto update, an edited receive text is re-parsed with the current
			// receive mode and the counter is updated.
			if(_compareText_R != textDataR.Text) {
				_bytesMain_R	= convertToBinary(
					textDataR.Text, 
					comboModeR.SelectedIndex
				);
				_bytesLen_R		= getArrayLength(_bytesMain_R);
				
				setupCounter();
				
				_textChanged_R	= false;
			}
		}
		#endregion
		
		/// <summary>
		/// Section and key names for the settings store. Every setting, including the accepted
		/// license key, is kept in the User section.
		/// </summary>
		struct ini {
			public const string	User			= "User";
			public const string	LicenseKey	= "LicenseKey";
			public const string	Port			= "Port";
			public const string	BaudRate		= "BaudRate";
			public const string	DataBits		= "DataBits";
			public const string	Parity			= "Parity";
			public const string	StopBits		= "StopBits";
			public const string	Handshaking		= "Handshaking";
			public const string	TimeOut			= "TimeOut";
			public const string	Thread			= "Thread";
			public const string	Delimiter		= "Delimiter";
			public const string	ModeW			= "ModeW";
			public const string	ModeR			= "ModeR";
			public const string	Min				= "Min";
			public const string	Max				= "Max";
			public const string	Condition		= "Condition";
		}
	}
}
