/*
 * Keeps the module's folder property pages in a typed list and gives each one a back-reference:
 * OnValidate rejects anything but an OBDELIXOlFolderPage, null included, with ArgumentException,
 * and OnInsertComplete then calls SetCollection(this) on the new page.
 */
using System;
using System.Collections;

namespace ObroVik.MSO
{
	/// <summary>The property pages the add-in adds to Outlook's Folder Properties dialog.</summary>
	public class OBDELIXOlFolderPageCollection : CollectionBase
	{
		private OBDELIXAddinModule owner;

		public OBDELIXOlFolderPageCollection(OBDELIXAddinModule owner)
		{
			this.owner = owner;
		}

		public OBDELIXAddinModule Owner
		{
			get { return owner; }
		}

		public OBDELIXOlFolderPage this[int index]
		{
			get { return (OBDELIXOlFolderPage)List[index]; }
		}

		public int Add(OBDELIXOlFolderPage item)
		{
			return List.Add(item);
		}

		public void Remove(OBDELIXOlFolderPage item)
		{
			// The guard is needed because CollectionBase throws when removing an item it does not
			// hold.
			if (List.Contains(item))
				List.Remove(item);
		}

		public int IndexOf(OBDELIXOlFolderPage item)
		{
			return List.IndexOf(item);
		}

		/// <summary>Disposes the items; each leaves the collection as it goes.</summary>
		public void Dispose()
		{
			// Runs backwards, so a page that removes itself during Dispose does not shift the
			// pages still waiting to be disposed.
			for (int i = Count - 1; i >= 0; i--)
			{
				OBDELIXOlFolderPage item = this[i];
				item.Dispose();
				// Removes the page only if Dispose left it in place: with 2 pages at i = 1,
				// self-removal makes Count 1, so this test is false.
				if (i < Count && this[i] == item)
					RemoveAt(i);
			}
		}

		protected override void OnInsertComplete(int index, object value)
		{
			((OBDELIXOlFolderPage)value).SetCollection(this);
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			// Clears the page's link only while it still names this collection, so a page moved
			// elsewhere keeps its new owner.
			if (((OBDELIXOlFolderPage)value).Collection == this)
				((OBDELIXOlFolderPage)value).SetCollection(null);
		}

		protected override void OnValidate(object value)
		{
			if (!(value is OBDELIXOlFolderPage))
				throw new ArgumentException("The collection holds OBDELIXOlFolderPage objects only.");
		}
	}
}
