using System.Data;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Summary description for ELinkDataAdapter.
	/// </summary>
	public sealed class ELinkDataAdapter : System.Data.Common.DbDataAdapter, IDbDataAdapter
	{
		/// <summary>
		/// Keys into the inherited Events list, one per event, so the two kinds of handler are
		/// stored apart.
		/// </summary>
		static private readonly object EventRowUpdated = new object();
		static private readonly object EventRowUpdating = new object();
		private ELinkSelectCommand _selectCommand;
		private IDbCommand _insertCommand;
		private IDbCommand _updateCommand;
		private IDbCommand _deleteCommand;

		public ELinkDataAdapter()
		{
		}

		[System.ComponentModel.Bindable(true), 
		System.ComponentModel.Category("Commands")]
		public ELinkSelectCommand SelectCommand
		{
			get {return _selectCommand;}
			set {_selectCommand = value;}
		}

		IDbCommand IDbDataAdapter.SelectCommand
		{
			get {return _selectCommand;}
			// Setting through the interface casts the value, so a command of any other type throws
			// InvalidCastException.
			set {_selectCommand = (ELinkSelectCommand) value;}
		}

		IDbCommand IDbDataAdapter.InsertCommand
		{
			get {return _insertCommand;}
			// The insert, update and delete setters also cast to ELinkSelectCommand, so only that
			// type or null is accepted.
			set {_insertCommand = (ELinkSelectCommand) value;}
		}

		IDbCommand IDbDataAdapter.UpdateCommand
		{
			get {return _updateCommand;}
			set {_updateCommand = (ELinkSelectCommand) value;}
		}

		IDbCommand IDbDataAdapter.DeleteCommand
		{
			get {return _deleteCommand;}
			set {_deleteCommand = (ELinkSelectCommand) value;}
		}

		/// <summary>
		/// These overrides make DbDataAdapter.Update raise events with the ELink argument types.
		/// OnRowUpdating and OnRowUpdated invoke handlers only for those types.
		/// </summary>
		protected override System.Data.Common.RowUpdatedEventArgs CreateRowUpdatedEvent(DataRow dataRow, IDbCommand command, StatementType statementType, System.Data.Common.DataTableMapping tableMapping)
		{
			return new ELinkRowUpdatedEventArgs(dataRow, command, statementType, tableMapping);
		}

		protected override System.Data.Common.RowUpdatingEventArgs CreateRowUpdatingEvent(DataRow dataRow, IDbCommand command, StatementType statementType, System.Data.Common.DataTableMapping tableMapping)
		{
			return new ELinkRowUpdatingEventArgs(dataRow, command, statementType, tableMapping);
		}

		/// <summary>
		/// Raises the RowUpdating event.
		/// </summary>
		/// <remarks> Overrides
		/// <see cref="System.Data.Common.DataAdapter.OnRowUpdating"/>.
		/// </remarks>
		/// <param name="value">A
		/// <see cref="System.Data.Common.RowUpdatingEventArgs"/> that
		/// contains the event data.</param>
		protected override void OnRowUpdating(System.Data.Common.RowUpdatingEventArgs value) 
		{
     		ELinkRowUpdatingEventHandler handler = (ELinkRowUpdatingEventHandler) Events[ELinkDataAdapter.EventRowUpdating];
			// The handler runs only when one is registered and the arguments are
			// ELinkRowUpdatingEventArgs. The base implementation is not called.
			if(((null != handler) && ((value as ELinkRowUpdatingEventArgs)!=null)) )
				handler(this, (ELinkRowUpdatingEventArgs) value);
		}

		/// <summary>
		/// Raises the RowUpdated event.
		/// </summary>
		/// <remarks> Overrides
		/// <see cref="System.Data.Common.DataAdapter.OnRowUpdated"/>.
		/// </remarks>
		/// <param name="value">A
		/// <see cref="System.Data.Common.RowUpdatedEventArgs"/> that
		/// contains the event data.</param>

		protected override void OnRowUpdated(System.Data.Common.RowUpdatedEventArgs value) 
		{
     		ELinkRowUpdatedEventHandler handler = (ELinkRowUpdatedEventHandler) Events[ELinkDataAdapter.EventRowUpdated];
			if(((null != handler) && ((value as ELinkRowUpdatedEventArgs)!=null)) )
				handler(this, (ELinkRowUpdatedEventArgs) value);
		}

		/// <summary>
		/// Represents the method that will handle the RowUpdating event.
		/// </summary>
		public event ELinkRowUpdatingEventHandler RowUpdating 
		{
			// Handlers are kept in the component's Events list under the static key rather than in
			// a field.
			add {Events.AddHandler(ELinkDataAdapter.EventRowUpdating, value);}
			remove {Events.RemoveHandler(ELinkDataAdapter.EventRowUpdating, value);}
		}

		/// <summary>
		/// Represents the method that will handle the RowUpdated event.
		/// </summary>
		public event ELinkRowUpdatedEventHandler RowUpdated 
		{
			add {Events.AddHandler(ELinkDataAdapter.EventRowUpdated, value);}
			remove {Events.RemoveHandler(ELinkDataAdapter.EventRowUpdated, value);}
		}
	}

	//=========================================================================
	/// <summary>
	/// Provides data for the 
	/// <see cref="ELinkDataAdapter.RowUpdating"/> event of a <see cref="ELinkDataAdapter"/>.
	/// </summary>
	public class ELinkRowUpdatingEventArgs : System.Data.Common.RowUpdatingEventArgs 
	{
		public ELinkRowUpdatingEventArgs(System.Data.DataRow row, IDbCommand command, StatementType statementType, System.Data.Common.DataTableMapping tableMapping) : base (row, command, statementType, tableMapping) {}
       
        /// <summary>
        /// Casting the base command means a command of another type throws InvalidCastException
        /// here.
        /// </summary>
        new public ELinkSelectCommand Command	// hide inherited property
		{
			get { return (ELinkSelectCommand) base.Command; }
			set { base.Command = value; }
		}
	}

	//=========================================================================
	/// <summary>
	/// Provides data for the 
	/// <see cref="ELinkDataAdapter.RowUpdated"/> event of a <see cref="ELinkDataAdapter"/>.
	/// </summary>
	public class ELinkRowUpdatedEventArgs : System.Data.Common.RowUpdatedEventArgs
	{
		public ELinkRowUpdatedEventArgs(System.Data.DataRow row, IDbCommand command, StatementType statementType, System.Data.Common.DataTableMapping tableMapping) : base (row, command, statementType, tableMapping) {}

		new public ELinkSelectCommand Command	// hide inherited property
		{
			get {return (ELinkSelectCommand) base.Command;}
		}
	}
}
