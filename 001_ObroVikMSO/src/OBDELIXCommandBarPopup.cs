/*
 * A command bar popup that owns a collection of child controls; the one collection serves both as
 * the designer-serialized Controls property and as the sub-collection the base class asks for.
 */
using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// A popup (submenu) of a command bar; its own controls are added inside it by the module.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), Designer(typeof(OBDELIXCommandBarPopupDesigner))]
	public class OBDELIXCommandBarPopup : OBDELIXCommandBarControl
	{
		/// <summary>
		/// Created in both constructors with this popup as owner, so it is never null.
		/// </summary>
		private OBDELIXCommandBarPopupControlCollection controls;

		public OBDELIXCommandBarPopup()
		{
			controls = new OBDELIXCommandBarPopupControlCollection(this);
		}

		public OBDELIXCommandBarPopup(IContainer container) : base(container)
		{
			controls = new OBDELIXCommandBarPopupControlCollection(this);
		}

		/// <summary>
		/// Content serialization makes the designer write out the children instead of replacing the
		/// collection.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Description("The controls of the popup.")]
		public OBDELIXCommandBarPopupControlCollection Controls
		{
			get { return controls; }
		}

		protected override OBDELIXBaseControlCollection GetSubCollection()
		{
			return controls;
		}

		protected override object GetSupportedTypeControl()
		{
			return MsoControlType.msoControlPopup;
		}
	}
}
