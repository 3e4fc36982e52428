using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// Runs a program's main window on a UI thread of its own, as the program does, and drives it
/// from the test thread as a user would. A timer on the UI thread answers the modal dialogs the
/// window opens, from Answers, else with the default answer: OK or Yes for a message box, Try
/// for the licence dialog, Cancel for a file dialog, the accept button for the rest.
/// </summary>
public sealed class Ui : IDisposable
{
	public static readonly string IniPath = Path.Combine(Application.StartupPath, Application.ProductName + ".ini");
	public static string PortDir { get { return Environment.GetEnvironmentVariable("COMMCHK_PORT_DIR"); } }
	public static string SiteDir { get { return Environment.GetEnvironmentVariable("COMMCHK_SITE_DIR"); } }

	/// <summary>For a message box: OK, Cancel, Yes or No. For a file dialog: the path, "" to cancel.
	/// For the licence dialog: Try, Exit, or a key to register.</summary>
	public readonly Queue<string> Answers = new Queue<string>();
	public readonly List<string> Messages = new List<string>();
	public readonly List<Form> Dialogs = new List<Form>();
	public readonly List<Exception> Errors = new List<Exception>();
	public Form Form;
	readonly HashSet<Form> _answered = new HashSet<Form>();
	readonly ManualResetEvent _shown = new ManualResetEvent(false);
	readonly ManualResetEvent _closed = new ManualResetEvent(false);
	Thread _thread;
	static Ui _current;

	static Ui()
	{
		Application.ThreadException += (s, e) => _current.Errors.Add(e.Exception);
	}

	/// <summary>Starts the window with the given ini file text (none: a fresh start).</summary>
	public static Ui Start<T>(string ini = null, params string[] answers) where T : Form, new()
	{
		var ui = new Ui();
		_current = ui;
		File.Delete(IniPath);
		if (ini != null)
		{
			File.WriteAllText(IniPath, ini);
		}
		foreach (string a in answers)
		{
			ui.Answers.Enqueue(a);
		}
		var thread = new Thread(() =>
		{
			var timer = new System.Windows.Forms.Timer();
			timer.Interval = 50;
			timer.Tick += (s, e) => ui.Answer();
			timer.Start();
			ui.Form = new T();
			ui.Form.Shown += (s, e) => ui._shown.Set();
			// Mono's Run at times waits for ever for a quit message lost with the closed window,
			// so the test goes on from FormClosed, and the thread is a background one.
			ui.Form.FormClosed += (s, e) =>
			{
				timer.Dispose();
				// The program leaves its dialogs to the finalizer, which under Mono fails when the
				// test domain unloads.
				ui.Dialogs.ForEach(d => d.Dispose());
				ui._closed.Set();
			};
			Application.Run(ui.Form);
			ui._closed.Set();
		});
		ui._thread = thread;
		thread.IsBackground = true;
		thread.SetApartmentState(ApartmentState.STA);
		thread.Start();
		Assert.True(WaitHandle.WaitAny(new WaitHandle[] { ui._shown, ui._closed }, 30000) != WaitHandle.WaitTimeout, "the window did not open");
		return ui;
	}

	public bool Closed { get { return _closed.WaitOne(0); } }

	/// <summary>On the UI thread (in WaitFor or Get): no dialog of this window is shown. Forms of
	/// earlier tests' threads do not count.</summary>
	public bool OnlyTheWindowOpen { get { return Application.OpenForms.Cast<Form>().Count(f => !f.InvokeRequired && f.Visible) == 1; } }

	/// <summary>Whether the window's Application.Run has returned, as it must for the program to end.</summary>
	public bool RunEnded(int milliseconds)
	{
		return _thread.Join(milliseconds);
	}

	public Control Find(string name)
	{
		Control[] found = Form.Controls.Find(name, true);
		Assert.True(found.Length == 1, "no control " + name);
		return found[0];
	}

	public T Get<T>(Func<T> read)
	{
		try
		{
			return (T)Form.Invoke(read);
		}
		catch (InvalidOperationException) when (Closed)
		{
			// The window closed after the caller looked, and took its handle with it: the read runs
			// here, as WaitFor's last check does.
			return read();
		}
	}

	public string Text(string name)
	{
		return Get(() => Find(name).Text);
	}

	/// <summary>Queues the action on the UI thread and returns once it has begun, not ended, since
	/// it may open a dialog or run the program's loop. Mono can run actions queued from another
	/// thread out of order, so the next one is queued only after this one has begun.</summary>
	public void Do(Action action)
	{
		var begun = new ManualResetEvent(false);
		Form.BeginInvoke((Action)(() =>
		{
			begun.Set();
			action();
		}));
		Assert.True(begun.WaitOne(20000), "the window did not take the action");
	}

	/// <summary>Clicks a button, checkbox or menu item, the last found by its field name.</summary>
	public void Click(string name)
	{
		Do(() =>
		{
			Control[] found = Form.Controls.Find(name, true);
			object target = found.Length > 0 ? found[0] : Form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(Form);
			if (target is CheckBox)
			{
				((CheckBox)target).Checked = !((CheckBox)target).Checked;
			}
			else if (target is Button)
			{
				((Button)target).PerformClick();
			}
			else if (target is ToolStripItem)
			{
				((ToolStripItem)target).PerformClick();
			}
			else
			{
				((MenuItem)target).PerformClick();
			}
		});
	}

	/// <summary>Chooses the port (1: COM1, the loopback plug) and checks Connect; waits until Send
	/// is enabled.</summary>
	public void Connect(int port = 1)
	{
		Select("comboPort", port);
		Click("checkConnect");
		Assert.True(WaitFor(() => Find("buttonWrite").Enabled), "not connected");
	}

	/// <summary>Unchecks Connect and waits until the UI thread has left the loop that Connect ran
	/// there (Thread OFF): under Mono, a window closed inside its DoEvents leaves Run waiting.</summary>
	public void Disconnect()
	{
		Click("checkConnect");
		Assert.True(WaitFor(() => Find("comboPort").Enabled && !Environment.StackTrace.Contains("beginCommLoop")), "not disconnected");
	}

	/// <summary>Sets a text box's text and leaves it, as typing and tabbing away does.</summary>
	public void Type(string name, string text)
	{
		Do(() =>
		{
			Control box = Find(name);
			box.Focus();
			box.Text = text;
			Form.SelectNextControl(box, true, true, true, true);
		});
	}

	public void Select(string name, int index)
	{
		Do(() => ((ComboBox)Find(name)).SelectedIndex = index);
	}

	public bool WaitFor(Func<bool> condition, int milliseconds = 5000)
	{
		DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
		while (DateTime.Now < end)
		{
			if (Closed || Get(condition))
			{
				return !Closed || condition();
			}
			Thread.Sleep(20);
		}
		return false;
	}

	public bool WaitForMessage(string start, int milliseconds = 5000)
	{
		return WaitFor(() => Messages.Exists(m => m.StartsWith(start)), milliseconds);
	}

	void Answer()
	{
		foreach (Form dialog in Application.OpenForms.Cast<Form>().ToList())
		{
			if (dialog == Form || dialog.InvokeRequired || !dialog.Visible || _answered.Contains(dialog) || !dialog.Modal)
			{
				continue;
			}
			_answered.Add(dialog);
			string answer = Answers.Count > 0 ? Answers.Dequeue() : null;
			Action click = null;
			if (dialog.GetType().Name == "MessageBoxForm")
			{
				// A message counts once its box is gone and the program has the answer, so that the
				// test's next step cannot run inside the box's modal loop.
				string message = (string)dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog);
				dialog.HandleDestroyed += (s, e) => Messages.Add(message);
				foreach (Control c in dialog.Controls)
				{
					Button b = c as Button;
					if (b != null && (b.Text == answer || (answer == null && click == null)))
					{
						click = b.PerformClick;
					}
				}
			}
			else if (dialog.GetType().Name == "FormDlgLicense")
			{
				Dialogs.Add(dialog);
				answer = answer ?? "Try";
				if (answer == "Try" || answer == "Exit")
				{
					click = ((Button)dialog.Controls.Find("button" + answer, true)[0]).PerformClick;
				}
				else
				{
					click = () =>
					{
						dialog.Controls.Find("textLicenseKey", true)[0].Text = answer;
						((Button)dialog.Controls.Find("buttonRegister", true)[0]).PerformClick();
						_answered.Remove(dialog);
					};
				}
			}
			else if (dialog.GetType().Name == "DialogForm")
			{
				// Mono lists the folder on a worker that then invokes on the dialog; answered before
				// that, the dialog is gone and the worker's exception ends the whole run.
				const BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
				foreach (Control view in dialog.Controls.Cast<Control>().Where(c => c.GetType().Name == "MWFFileView"))
				{
					object vfs = view.GetType().GetFields(flags).First(f => f.FieldType.Name == "MWFVFS").GetValue(view);
					Thread worker = (Thread)vfs.GetType().GetFields(flags).First(f => f.FieldType == typeof(Thread)).GetValue(vfs);
					if (worker != null)
					{
						worker.Join(10000);
					}
				}
				if (!string.IsNullOrEmpty(answer))
				{
					foreach (Control c in dialog.Controls)
					{
						if (c.GetType() == typeof(ComboBox) && ((ComboBox)c).DropDownStyle == ComboBoxStyle.DropDown)
						{
							c.Text = answer;
						}
					}
					click = ((Button)dialog.AcceptButton).PerformClick;
				}
				else
				{
					click = ((Button)dialog.CancelButton).PerformClick;
				}
			}
			else
			{
				Dialogs.Add(dialog);
				click = ((Button)dialog.AcceptButton).PerformClick;
			}
			dialog.BeginInvoke(click);
		}
	}

	/// <summary>Closes the window (answering its confirmation with OK) and fails the test on any
	/// exception the window's handlers threw.</summary>
	public void Dispose()
	{
		if (!Closed)
		{
			// Under Mono, a window closed under a dialog still open leaves Application.Run waiting.
			WaitFor(() => OnlyTheWindowOpen, 20000);
			Do(() => Form.Close());
		}
		Assert.True(_closed.WaitOne(20000), "the window did not close");
		// A thread left running its loop would share Mono's X connection and input method with the
		// next test's window, and that at times crashes mono.
		Assert.True(RunEnded(10000), "the window's thread did not end");
		Assert.Empty(Errors);
	}
}
