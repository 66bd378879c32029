using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The child controls (or items) of a ribbon control. Each member gets a back-reference to this
	/// collection, so it can reach its owner (Collection.Owner). The owner decides which control
	/// types it takes (IsControlAllowed), and the restricted count given by the owner is the most
	/// members the collection holds (0 means no limit).
	/// </summary>
	[ComVisible(false)]
	public class OBDELIXRibbonControlCollection : CollectionBase, IDisposable
	{
		public enum Action { Insert, Remove, Set, Clear }
		public delegate void OBDELIXOnCollectionChanged_EventHandler(int index, object value, Action action);

		/// <summary>
		/// Raised after each change, except between BeginUpdate and EndUpdate.
		/// </summary>
		public event OBDELIXOnCollectionChanged_EventHandler OnCollectionChanged;
		/// <summary>
		/// Raised by EndUpdate, once for a whole batch of changes.
		/// </summary>
		public event EventHandler OnEndUpdate;

		private bool disposed = false;
		private int updateCount = 0;
		private OBDELIXRibbonCustomControl owner = null;
		private int restricted = 0;

		public OBDELIXRibbonControlCollection(OBDELIXRibbonCustomControl owner, int restricted)
		{
			this.owner = owner;
			this.restricted = restricted;
		}

		public OBDELIXRibbonCustomControl Owner
		{
			get { return this.owner; }
		}

		public OBDELIXRibbonCustomControl this[int index]
		{
			get { return (OBDELIXRibbonCustomControl)this.List[index]; }
		}

		public OBDELIXRibbonCustomControl Add(OBDELIXRibbonCustomControl control)
		{
			if (!this.List.Contains(control))
				this.List.Add(control);
			return control;
		}

		public void Insert(int index, OBDELIXRibbonCustomControl control)
		{
			this.List.Insert(index, control);
		}

		public int IndexOf(OBDELIXRibbonCustomControl control)
		{
			return this.List.IndexOf(control);
		}

		public bool Contains(OBDELIXRibbonCustomControl control)
		{
			return this.List.Contains(control);
		}

		public void Remove(OBDELIXRibbonCustomControl control)
		{
			if (this.List.Contains(control))
				this.List.Remove(control);
		}

		public void BeginUpdate()
		{
			this.updateCount++;
		}

		public void EndUpdate()
		{
			if (this.updateCount > 0 && --this.updateCount == 0 && this.OnEndUpdate != null)
				this.OnEndUpdate(this, EventArgs.Empty);
		}

		/// <summary>
		/// Detaches the members; the controls themselves belong to the module's container, which
		/// disposes them.
		/// </summary>
		public void Dispose()
		{
			if (!this.disposed)
			{
				this.disposed = true;
				this.Clear();
			}
			GC.SuppressFinalize(this);
		}

		private void Check(object value, bool adding)
		{
			IADXRibbonComponent control = value as IADXRibbonComponent;
			if (control == null)
				throw new ArgumentException("Only ribbon controls can be added to the collection.");
			if (adding && this.restricted > 0 && this.List.Count >= this.restricted)
				throw new ArgumentException("The collection can hold " + this.restricted.ToString() + " controls at most.");
			if (this.owner != null && !this.owner.AsRibbon.IsControlAllowed(control))
				throw new ArgumentException("A " + value.GetType().Name + " can't be added to a " + this.owner.GetType().Name + ".");
		}

		private void Changed(int index, object value, Action action)
		{
			if (this.updateCount == 0 && this.OnCollectionChanged != null)
				this.OnCollectionChanged(index, value, action);
		}

		protected override void OnInsert(int index, object value)
		{
			this.Check(value, true);
			base.OnInsert(index, value);
		}

		protected override void OnInsertComplete(int index, object value)
		{
			base.OnInsertComplete(index, value);
			((IADXRibbonComponent)value).SetCollection(this);
			this.Changed(index, value, Action.Insert);
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			base.OnRemoveComplete(index, value);
			((IADXRibbonComponent)value).SetCollection(null);
			this.Changed(index, value, Action.Remove);
		}

		protected override void OnSet(int index, object oldValue, object newValue)
		{
			this.Check(newValue, false);
			base.OnSet(index, oldValue, newValue);
		}

		protected override void OnSetComplete(int index, object oldValue, object newValue)
		{
			base.OnSetComplete(index, oldValue, newValue);
			((IADXRibbonComponent)oldValue).SetCollection(null);
			((IADXRibbonComponent)newValue).SetCollection(this);
			this.Changed(index, newValue, Action.Set);
		}

		protected override void OnClear()
		{
			for (int i = 0; i < this.List.Count; i++)
				((IADXRibbonComponent)this.List[i]).SetCollection(null);
			base.OnClear();
		}

		protected override void OnClearComplete()
		{
			base.OnClearComplete();
			this.Changed(-1, null, Action.Clear);
		}
	}
}
