using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// Base of the application-level event components (Outlook, Word, Excel, ...). The add-in module
	/// finds each one dropped on it by ClassName, hands it to the host's event sink, and sets
	/// AddinModule so that handler errors reach the module's OnError.
	/// </summary>
	[ToolboxItem(false)]
	[ComVisible(false)]
	public class OBDELIXBaseAppEvents : Component
	{
		private OBDELIXAddinModule addinModule = null;

		/// <summary>
		/// The name the module registers the component under, e.g. "Microsoft Word Events".
		/// </summary>
		[Browsable(false)]
		public virtual string ClassName
		{
			get { return string.Empty; }
		}

		internal OBDELIXAddinModule AddinModule
		{
			get { return this.addinModule; }
			set { this.addinModule = value; }
		}
	}
}
