// Office stand-in host: the command-bar customizations that Office keeps from one session to the
// next. Bars and controls that add-ins add without Temporary are kept, per kind of window, when a
// window closes, written at exit to the user's registry (where the add-ins keep their own records
// of them) and put back on every new window of that kind.
using System;
using System.Collections;
using Microsoft.Office.Core;
using Microsoft.Win32;
using ObroVik.MSO;

namespace OfficeHost
{
	internal class BarLayouts
	{
		private readonly string key;
		private readonly Hashtable saved = new Hashtable();

		/// <summary>
		/// They are the value Bars of HKCU\Software\OfficeHost\&lt;App&gt;.
		/// </summary>
		internal BarLayouts(string app)
		{
			key = "Software\\OfficeHost\\" + app;
			using (RegistryKey k = Registry.CurrentUser.OpenSubKey(key))
				foreach (string line in k != null ? (string[])k.GetValue("Bars", new string[0]) : new string[0])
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
			if (lines == null || lines.Count == 0) return;
			Host.Current.restoring = true;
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
			Host.Current.restoring = false;
			Host.Log("kept bars and controls restored in " + bars.window + ": " + lines.Count + " entries");
		}

		/// <summary>
		/// Forgets the kept bars named and the kept controls tagged as given, and the controls
		/// on those bars.
		/// </summary>
		internal void Forget(Hashtable barNames, Hashtable tags)
		{
			if (barNames.Count + tags.Count == 0) return;
			foreach (ArrayList lines in saved.Values)
				foreach (string[] f in lines.ToArray())
					if (f[1] == "bar" ? barNames.ContainsKey(f[2]) : tags.ContainsKey(f[7]) || barNames.ContainsKey(f[2].Split('>')[0]))
						lines.Remove(f);
			Save();
		}

		internal void Save()
		{
			ArrayList all = new ArrayList();
			foreach (ArrayList lines in saved.Values)
				foreach (string[] f in lines)
					all.Add(String.Join("\t", f));
			using (RegistryKey k = Registry.CurrentUser.CreateSubKey(key))
				k.SetValue("Bars", (string[])all.ToArray(typeof(string)), RegistryValueKind.MultiString);
		}
	}
}
