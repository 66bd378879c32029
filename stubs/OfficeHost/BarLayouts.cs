// Office stand-in host: the command-bar customizations that Office keeps from one session to the
// next. Bars and controls that add-ins add without Temporary are kept, per kind of window, when a
// window closes, written to a file at exit and put back on every new window of that kind.
using System;
using System.Collections;
using System.IO;
using Microsoft.Office.Core;
using ObroVik.MSO;

namespace OfficeHost
{
	internal class BarLayouts
	{
		private readonly string path;
		private readonly Hashtable saved = new Hashtable();

		/// <summary>
		/// The file is &lt;App&gt;.bars in $OFFICEHOST_DATA, or in OfficeHost under the user's
		/// application data.
		/// </summary>
		internal BarLayouts(string app)
		{
			string dir = Environment.GetEnvironmentVariable("OFFICEHOST_DATA");
			if (String.IsNullOrEmpty(dir))
				dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "OfficeHost");
			path = Path.Combine(dir, app + ".bars");
			if (File.Exists(path))
				foreach (string line in File.ReadAllLines(path))
				{
					string[] f = line.Split('\t');
					if (!saved.ContainsKey(f[0])) saved[f[0]] = new ArrayList();
					((ArrayList)saved[f[0]]).Add(f);
				}
		}

		internal void Keep(CommandBars bars)
		{
			if (bars == null) return;
			ArrayList lines = new ArrayList();
			foreach (CommandBar bar in bars)
				if (!bar.BuiltIn && !bar.Temporary)
					lines.Add(new string[] { bars.window, "bar", bar.Name, ((int)bar.Position).ToString(), bar.Visible.ToString(), bar.Enabled.ToString() });
			foreach (CommandBar bar in bars)
				if (!bar.Temporary && bar.owner == null)
					KeepControls(bars.window, bar.Name, bar, lines);
			saved[bars.window] = lines;
		}

		private static void KeepControls(string window, string barPath, CommandBar bar, ArrayList lines)
		{
			foreach (CommandBarControl c in bar.Controls)
			{
				if (c.Temporary) continue;
				if (!c.original)
				{
					CommandBarButton b = c as CommandBarButton;
					lines.Add(new string[] { window, "control", barPath, ((int)c.Type).ToString(), c.Id.ToString(), c.Index.ToString(),
						Clean(c.Caption), Clean(c.Tag), Clean(c.Parameter), Clean(c.OnAction), Clean(c.TooltipText), Clean(c.DescriptionText),
						c.BeginGroup.ToString(), c.Visible.ToString(), c.Enabled.ToString(),
						b != null ? ((int)b.State).ToString() : "0", b != null ? ((int)b.Style).ToString() : "0" });
				}
				if (c is CommandBarPopup)
					KeepControls(window, barPath + ">" + c.Caption, ((CommandBarPopup)c).CommandBar, lines);
			}
		}

		private static string Clean(string s)
		{
			return (s ?? "").Replace('\t', ' ').Replace('\r', ' ').Replace('\n', ' ');
		}

		/// <summary>
		/// Puts the kept bars and controls on a new window's bars.
		/// </summary>
		internal void Apply(CommandBars bars)
		{
			ArrayList lines = saved[bars.window] as ArrayList;
			if (lines == null) return;
			foreach (string[] f in lines)
				try
				{
					if (f[1] == "bar")
					{
						CommandBar bar = bars.Add(f[2], Int32.Parse(f[3]), false, false);
						bar.Visible = Boolean.Parse(f[4]);
						bar.Enabled = Boolean.Parse(f[5]);
						continue;
					}
					string[] steps = f[2].Split('>');
					CommandBar parent = bars[steps[0]];
					for (int i = 1; i < steps.Length; i++)
						parent = ((CommandBarPopup)parent.Controls[steps[i]]).CommandBar;
					CommandBarControl c = parent.Controls.Add(Int32.Parse(f[3]), Int32.Parse(f[4]), f[8], Int32.Parse(f[5]), false);
					c.Caption = f[6];
					c.Tag = f[7];
					c.OnAction = f[9];
					c.TooltipText = f[10];
					c.DescriptionText = f[11];
					c.BeginGroup = Boolean.Parse(f[12]);
					c.Visible = Boolean.Parse(f[13]);
					c.Enabled = Boolean.Parse(f[14]);
					CommandBarButton b = c as CommandBarButton;
					if (b != null)
					{
						b.State = (OBDELIXMsoButtonState)Int32.Parse(f[15]);
						b.Style = (OBDELIXMsoButtonStyle)Int32.Parse(f[16]);
					}
				}
				catch (Exception e)
				{
					Host.Log("kept bar entry not restored (" + String.Join(" ", f) + "): " + e.Message);
				}
		}

		internal void Save()
		{
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			using (StreamWriter w = new StreamWriter(path))
				foreach (ArrayList lines in saved.Values)
					foreach (string[] f in lines)
						w.WriteLine(String.Join("\t", f));
		}
	}
}
