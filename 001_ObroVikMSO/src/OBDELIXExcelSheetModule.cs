using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// A document module for an Excel worksheet (Worksheet) of the workbooks the module's
	/// property marks: connected to that sheet while its workbook is open.
	/// </summary>
	[ToolboxItem(false), Designer(typeof(MSFormsExcelDesigner), typeof(IRootDesigner))]
	public class OBDELIXExcelSheetModule : OBDELIXDocumentModule
	{
		private string worksheet = String.Empty;
		private object worksheetObj = null;

		public OBDELIXExcelSheetModule() {}

		[Description("Occurs when the module's worksheet is activated.")]
		public event EventHandler SheetActivate;

		[DefaultValue(""), Description("The name of the module's worksheet.")]
		public string Worksheet
		{
			get { return worksheet; }
			set { worksheet = value == null ? String.Empty : value; }
		}

		[Browsable(false)]
		public object WorksheetObj
		{
			get { return worksheetObj; }
		}

		/// <summary>The workbook of the connected worksheet.</summary>
		[Browsable(false)]
		public object Parent
		{
			get { return worksheetObj == null ? null : GetProperty(worksheetObj, "Parent"); }
		}

		[Browsable(false)]
		public bool IsConnected
		{
			get { return worksheetObj != null; }
		}

		/// <summary>Connects the module and its MS Forms controls (the sheet's OLE objects by name).</summary>
		internal bool ConnectTo(object sheet)
		{
			if (sheet == null) return false;
			if (worksheetObj != null)
				RemoveConnection();
			worksheetObj = sheet;
			ConnectControls(new ControlFinder(FindControl));
			return true;
		}

		internal void RemoveConnection()
		{
			ClearControls();
			worksheetObj = null;
		}

		private object FindControl(string controlName)
		{
			return GetProperty(GetProperty(worksheetObj, "OLEObjects", controlName), "Object");
		}

		internal void DoSheetActivate()
		{
			if (SheetActivate != null)
				try { SheetActivate(this, EventArgs.Empty); }
				catch (Exception e) { MainModule.DoError(this, OBDELIXExternalException.Wrap(e)); }
		}
	}
}
