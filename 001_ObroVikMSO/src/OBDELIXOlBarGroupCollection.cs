/*
 * A typed list of OBDELIXOlBarGroup objects tied to one owning manager. Inserting a group points
 * its Collection at this list, removing it clears that link, and OnValidate rejects any other
 * type.
 */
using System;
using System.Collections;

namespace ObroVik.MSO
{
	/// <summary>The groups an OBDELIXOlBarShortcutManager adds to the Outlook Bar.</summary>
	public class OBDELIXOlBarGroupCollection : CollectionBase
	{
		private OBDELIXOlBarShortcutManager owner;

		public OBDELIXOlBarGroupCollection(OBDELIXOlBarShortcutManager owner)
		{
			this.owner = owner;
		}

		public OBDELIXOlBarShortcutManager Owner
		{
			get { return owner; }
		}

		public OBDELIXOlBarGroup this[int index]
		{
			get { return (OBDELIXOlBarGroup)List[index]; }
		}

		public int Add(OBDELIXOlBarGroup item)
		{
			return List.Add(item);
		}

		public void Remove(OBDELIXOlBarGroup item)
		{
			// The Contains check makes removing an absent group do nothing, where CollectionBase
			// would otherwise throw.
			if (List.Contains(item))
				List.Remove(item);
		}

		public int IndexOf(OBDELIXOlBarGroup item)
		{
			return List.IndexOf(item);
		}

		/// <summary>Disposes the items; each leaves the collection as it goes.</summary>
		public void Dispose()
		{
			for (int i = Count - 1; i >= 0; i--)
			{
				OBDELIXOlBarGroup item = this[i];
				item.Dispose();
				// A disposed group may already have removed itself, so the slot is checked before
				// RemoveAt; this avoids removing a different item or indexing past the end.
				if (i < Count && this[i] == item)
					RemoveAt(i);
			}
		}

		protected override void OnInsertComplete(int index, object value)
		{
			((OBDELIXOlBarGroup)value).SetCollection(this);
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			// The link is cleared only while it still points here, so a group already moved to
			// another collection keeps its new link.
			if (((OBDELIXOlBarGroup)value).Collection == this)
				((OBDELIXOlBarGroup)value).SetCollection(null);
		}

		protected override void OnValidate(object value)
		{
			if (!(value is OBDELIXOlBarGroup))
				throw new ArgumentException("The collection holds OBDELIXOlBarGroup objects only.");
		}
	}
}
