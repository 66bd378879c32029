/*
 * Builds a PowerPoint ribbon tab holding one group and one button, plus a task pane that starts
 * hidden. Clicking the button flips the pane's visibility and sets the caption to the action the
 * next click will take. When PowerPoint raises a new-presentation event, a line is added to the
 * pane's list if a pane instance exists. Every component is created on one container, which
 * GetContainer returns.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ObroVik.MSO;

namespace RibbonSample
{
	/// <summary>
	/// A PowerPoint 2007 add-in: the "Sample" tab's button shows or hides the "Notes" task pane,
	/// which lists the presentations PowerPoint creates.
	/// </summary>
	[ComVisible(true), ProgId("RibbonSample.AddinModule"), Guid("6F1C9A2E-5B47-4D08-93E1-C2A7B4D6E815")]
	public class AddinModule : OBDELIXAddinModule
	{
		private Container components = new Container();
		private OBDELIXTaskPane notes;

		public AddinModule()
		{
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab(components);
			tab.Id = "sampleTab";
			tab.Caption = "Sample";
			OBDELIXRibbonGroup group = new OBDELIXRibbonGroup(components);
			group.Id = "sampleGroup";
			group.Caption = "Notes";
			OBDELIXRibbonButton button = new OBDELIXRibbonButton(components);
			button.Id = "notesButton";
			button.Caption = "Show Notes";
			// The handler reads the notes field when clicked, not when attached, so assigning
			// notes further down the constructor works.
			button.OnClick += delegate
			{
				notes.Visible = !notes.Visible;
				button.Caption = notes.Visible ? "Hide Notes" : "Show Notes";
			};
			group.Controls.Add(button);
			tab.Controls.Add(group);
			tab.Ribbons = OBDELIXRibbons.msrPowerPointPresentation;

			notes = new OBDELIXTaskPane(components);
			// Must equal the ProgId on NotesPane, because the handler below casts the pane's
			// control to NotesPane.
			notes.ControlProgID = "RibbonSample.NotesPane";
			notes.Title = "Notes";
			notes.Visible = false;
			TaskPanes.Add(notes);

			OBDELIXPowerPointAppEvents events = new OBDELIXPowerPointAppEvents(components);
			events.NewPresentation += delegate(object sender, object presentation)
			{
				// Looks up the instance with a null key; when that returns null, the event is
				// dropped rather than queued.
				OBDELIXTaskPane.OBDELIXCustomTaskPaneInstance pane = notes[null];
				if (pane != null)
					((NotesPane)pane.Control).Add("new presentation: " + presentation);
			};

			AddinName = "Ribbon Sample";
			SupportedApps = OBDELIXOfficeHostApp.ohaPowerPoint;
		}

		public override IContainer GetContainer()
		{
			return components;
		}

		[ComRegisterFunction]
		public static void AddinRegister(Type t)
		{
			OBDELIXRegister(t);
		}

		[ComUnregisterFunction]
		public static void AddinUnregister(Type t)
		{
			OBDELIXUnregister(t);
		}
	}

	/// <summary>
	/// The task pane's content: a list of what happened.
	/// </summary>
	[ComVisible(true), ProgId("RibbonSample.NotesPane"), Guid("A83E0D51-2C6F-4B9A-8D17-4E5F6A7B8C92")]
	public class NotesPane : UserControl
	{
		private ListBox list = new ListBox();

		public NotesPane()
		{
			list.Dock = DockStyle.Fill;
			Controls.Add(list);
		}

		public void Add(string line)
		{
			list.Items.Add(line);
			Console.WriteLine("Notes pane: " + line);
		}
	}
}
