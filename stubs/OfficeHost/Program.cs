// Office stand-in host: the start. OfficeHost [--name Outlook] [--version 11.0] [--script file]
// [--unregister] <add-in assembly>... installs the host, registers the add-ins, starts, and runs
// a Windows Forms message loop on its main thread while the commands (from the script or from
// standard input) are carried out on that thread, one after the other; the end of the input
// quits.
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
			host.Start();
			TextReader input = script != null ? new StreamReader(script) : Console.In;
			Thread reader = new Thread(delegate() { Feed(host, ui, input); });
			reader.IsBackground = true;
			reader.Start();
			System.Windows.Forms.Application.Run();
			return 0;
		}

		/// <summary>
		/// Hands each command to the UI thread and waits until it is done, or until the UI thread
		/// is idle in a dialog that the command opened (the next commands then answer it).
		/// </summary>
		private static void Feed(Host host, Control ui, TextReader input)
		{
			string line;
			while ((line = input.ReadLine()) != null)
			{
				string trimmed = line.Trim();
				if (trimmed.StartsWith("wait "))
				{
					Thread.Sleep(Int32.Parse(trimmed.Substring(5).Trim()));
					continue;
				}
				Log("> " + trimmed);
				Run(host, ui, trimmed);
				if (trimmed == "quit") return;
			}
			Run(host, ui, "quit");
		}

		private static void Log(string line)
		{
			if (line != "> ") Host.Log(line);
		}

		private static void Run(Host host, Control ui, string line)
		{
			ManualResetEvent done = new ManualResetEvent(false);
			EventHandler idle = delegate { done.Set(); };
			ui.BeginInvoke((MethodInvoker)delegate
			{
				System.Windows.Forms.Application.Idle += idle;
				try
				{
					host.Execute(line);
				}
				catch (Exception e)
				{
					Host.Log("error: " + Host.Message(e));
				}
				finally
				{
					System.Windows.Forms.Application.Idle -= idle;
					done.Set();
				}
			});
			done.WaitOne();
		}
	}
}
