using System;
using System.Collections;

namespace ObroVik.MSO
{
	/// <summary>
	/// The controls of a command bar or popup, in the order they appear there. Each control
	/// knows the collection it is in, so that it can find its bar (GetCommandBar) and leave the
	/// collection when it is disposed.
	/// </summary>
	public class OBDELIXBaseControlCollection : CollectionBase
	{
		private object owner;

		public OBDELIXBaseControlCollection(object owner)
		{
			this.owner = owner;
		}

		/// <summary>The command bar or popup that holds the controls.</summary>
		public object Owner
		{
			get { return owner; }
		}

		public OBDELIXCommandBarControl this[int index]
		{
			get { return (OBDELIXCommandBarControl)List[index]; }
		}

		public int Add(OBDELIXCommandBarControl control)
		{
			return List.Add(control);
		}

		public void Insert(int index, OBDELIXCommandBarControl control)
		{
			List.Insert(index, control);
		}

		public void Remove(OBDELIXCommandBarControl control)
		{
			if (List.Contains(control))
				List.Remove(control);
		}

		public int IndexOf(OBDELIXCommandBarControl control)
		{
			return List.IndexOf(control);
		}

		public bool Contains(OBDELIXCommandBarControl control)
		{
			return List.Contains(control);
		}

		protected override void OnInsertComplete(int index, object value)
		{
			(value as OBDELIXCommandBarControl).owner = this;
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			if ((value as OBDELIXCommandBarControl).owner == this)
				(value as OBDELIXCommandBarControl).owner = null;
		}

		protected override void OnValidate(object value)
		{
			if (!(value is OBDELIXCommandBarControl))
				throw new ArgumentException("The collection holds OBDELIXCommandBarControl objects only.");
		}
	}
}
