/*
 * Keeps the additional-module items of one add-in module in the order they are added. Every insert
 * or set through List runs OnValidate, which refuses anything other than an
 * OBDELIXAddinAdditionalModuleItem, null included, with ArgumentException.
 */
using System;
using System.Collections;

namespace ObroVik.MSO
{
	/// <summary>The additional modules of an add-in module, in loading order.</summary>
	public class OBDELIXAddinAdditionalModuleCollection : CollectionBase
	{
		private OBDELIXAddinModule owner;

		public OBDELIXAddinAdditionalModuleCollection(OBDELIXAddinModule owner)
		{
			this.owner = owner;
		}

		public OBDELIXAddinModule Owner
		{
			get { return owner; }
		}

		public OBDELIXAddinAdditionalModuleItem this[int index]
		{
			get { return (OBDELIXAddinAdditionalModuleItem)List[index]; }
		}

		/// <summary>
		/// Duplicates are accepted. The result is the new item's zero-based index.
		/// </summary>
		public int Add(OBDELIXAddinAdditionalModuleItem item)
		{
			return List.Add(item);
		}

		public void Remove(OBDELIXAddinAdditionalModuleItem item)
		{
			// CollectionBase throws when asked to remove an absent item, so the Contains check
			// makes that case a silent no-op.
			if (List.Contains(item))
				List.Remove(item);
		}

		protected override void OnValidate(object value)
		{
			if (!(value is OBDELIXAddinAdditionalModuleItem))
				throw new ArgumentException("The collection holds OBDELIXAddinAdditionalModuleItem objects only.");
		}
	}
}
