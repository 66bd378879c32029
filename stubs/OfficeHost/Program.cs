// Office stand-in host: the start. OfficeHost [--name Outlook] [--version 11.0] [--script file]
// [--unregister] <add-in assembly>... installs the host, registers the add-ins and runs a Windows
// Forms message loop on its main thread, on which the start and then the commands (from the
// script or from standard input) are carried out one after the other; the end of the input quits.
using System;
using System.Collections;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace OfficeHost
{
	public static class Program
	{
		[STAThread]
		public static int Main(string[] args)
		{
			string name = "Outlook", version = "11.0", script = null;
			bool unregister = false;
			ArrayList assemblies = new ArrayList();
			for (int i = 0; i < args.Length; i++)
			{
				if (args[i] == "--name") name = args[++i];
				else if (args[i] == "--version") version = args[++i];
				else if (args[i] == "--script") script = args[++i];
				else if (args[i] == "--unregister") unregister = true;
				else assemblies.Add(args[i]);
			}
			Host host = new Host(name, version);
			host.Install();
			foreach (string assembly in assemblies)
			{
				if (unregister) host.Unregister(assembly);
				else host.Register(assembly);
			}
			if (unregister) return 0;

			Control ui = new Control();
			ui.CreateControl();
			IntPtr handle = ui.Handle;
			host.Quitted += delegate { System.Windows.Forms.Application.ExitThread(); };
			System.Windows.Forms.Application.Idle += delegate
			{
				if (running > 0 && stepStarted && DialogOpen())
				{
					idleInDialog = true;
					progress.Set();
				}
			};
			TextReader input = script != null ? new StreamReader(script) : Console.In;
			Thread reader = new Thread(delegate() { Feed(host, ui, input); });
			reader.IsBackground = true;
			reader.Start();
			System.Windows.Forms.Application.Run();
			return 0;
		}

		/// <summary>
		/// Hands each command to the UI thread and waits until it and the commands it ran inside
		/// of are done, or until the UI thread, once it has begun the command, is idle in an open
		/// dialog (which the next commands then answer).
		/// </summary>
		private static void Feed(Host host, Control ui, TextReader input)
		{
			// the commands that fill the store (folder, mail, contact, user) at the top of the input
			// run before the add-ins start, as the store's content is there when Outlook starts;
			// the start then runs on the UI thread like a command, so that a dialog it shows can
			// be answered by the next commands
			bool started = false;
			string line;
			while ((line = input.ReadLine()) != null)
			{
				string trimmed = line.Trim();
				if (!started && !System.Text.RegularExpressions.Regex.IsMatch(trimmed, "^(#.*|folder\\b.*|mail\\b.*|contact\\b.*|distlist\\b.*|user\\b.*|echo\\b.*|)$"))
				{
					started = true;
					Run(ui, delegate { host.Start(); });
				}
				if (trimmed.StartsWith("wait "))
				{
					Thread.Sleep(Int32.Parse(trimmed.Substring(5).Trim()));
					continue;
				}
				Log("> " + trimmed);
				Run(ui, delegate { host.Execute(trimmed); });
				if (trimmed == "quit") return;
			}
			if (!started) Run(ui, delegate { host.Start(); });
			Run(ui, host.Quit);
		}

		private static void Log(string line)
		{
			if (line != "> ") Host.Log(line);
		}

		private static int running;
		private static volatile bool idleInDialog, stepStarted;
		private static readonly AutoResetEvent progress = new AutoResetEvent(false);

		private static void Run(Control ui, MethodInvoker step)
		{
			bool finished = false;
			idleInDialog = stepStarted = false;
			Interlocked.Increment(ref running);
			ui.BeginInvoke((MethodInvoker)delegate
			{
				stepStarted = true;
				try
				{
					step();
				}
				catch (Exception e)
				{
					Host.Log("error: " + Host.Message(e));
				}
				finally
				{
					finished = true;
					Interlocked.Decrement(ref running);
					progress.Set();
				}
			});
			while (!(finished && running == 0) && !idleInDialog)
				progress.WaitOne();
		}

		/// <summary>
		/// Whether a modal dialog is open and not closing.
		/// </summary>
		private static bool DialogOpen()
		{
			foreach (Form form in System.Windows.Forms.Application.OpenForms)
				if (form.Visible && form.Modal && form.DialogResult == DialogResult.None)
					return true;
			return false;
		}
	}
}
