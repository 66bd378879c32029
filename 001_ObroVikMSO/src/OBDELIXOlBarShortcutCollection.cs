/*
 * Holds a group's shortcuts in a typed list and links each one back to it: every insert passes
 * OnValidate, which rejects anything but a shortcut (null included) with ArgumentException, and
 * then OnInsertComplete calls SetCollection(this) on the new shortcut.
 */
using System;
using System.Collections;

namespace ObroVik.MSO
{
	/// <summary>The shortcuts of an Outlook Bar group.</summary>
	public class OBDELIXOlBarShortcutCollection : CollectionBase
	{
		private OBDELIXOlBarGroup owner;

		public OBDELIXOlBarShortcutCollection(OBDELIXOlBarGroup owner)
		{
			this.owner = owner;
		}

		public OBDELIXOlBarGroup Owner
		{
			get { return owner; }
		}

		public OBDELIXOlBarShortcut this[int index]
		{
			get { return (OBDELIXOlBarShortcut)List[index]; }
		}

		public int Add(OBDELIXOlBarShortcut item)
		{
			return List.Add(item);
		}

		public void Remove(OBDELIXOlBarShortcut item)
		{
			// CollectionBase throws when asked to remove an item it does not hold, so an absent
			// shortcut (or null) is a no-op here.
			if (List.Contains(item))
				List.Remove(item);
		}

		public int IndexOf(OBDELIXOlBarShortcut item)
		{
			return List.IndexOf(item);
		}

		/// <summary>Disposes the items; each leaves the collection as it goes.</summary>
		public void Dispose()
		{
			// Walks from the end so that indexes below i stay valid when a shortcut's Dispose
			// takes it out of the list.
			for (int i = Count - 1; i >= 0; i--)
			{
				OBDELIXOlBarShortcut item = this[i];
				item.Dispose();
				// The shortcut's Dispose may already have removed it: with 3 items at i = 2,
				// self-removal leaves Count 2, so the test fails and RemoveAt is skipped;
				// otherwise RemoveAt(2) drops it here.
				if (i < Count && this[i] == item)
					RemoveAt(i);
			}
		}

		protected override void OnInsertComplete(int index, object value)
		{
			((OBDELIXOlBarShortcut)value).SetCollection(this);
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			// A shortcut already moved to another collection keeps its link to that collection.
			if (((OBDELIXOlBarShortcut)value).Collection == this)
				((OBDELIXOlBarShortcut)value).SetCollection(null);
		}

		protected override void OnValidate(object value)
		{
			if (!(value is OBDELIXOlBarShortcut))
				throw new ArgumentException("The collection holds OBDELIXOlBarShortcut objects only.");
		}
	}
}
