/*
 * Holds a child record named by an upper-cased target and a positive key, plus a map from field
 * names to relationship strings that internal code reads through Relationship.
 */
namespace RalteRel.ELinkProvider
{
	//********** Class Detail *************

	public class Detail
	{
		private string _target;
		private long _key;
		private System.Collections.Specialized.StringDictionary _relationships;

		public Detail(string target, long key)
		{
			Target = target;
			Key = key;
			_relationships = new System.Collections.Specialized.StringDictionary();
		}

		public string Target
		{
			get {return _target;}
			set
			{
				if( value != null )
					_target = value.ToUpper();
				else
					throw new System.ArgumentNullException("target", "The target cannot be null");
			}
		}

		public long Key
		{
			get {return _key;}
			set 
			{
				// Zero and negative keys are rejected here, so the constructor throws for them
				// too.
				if( value > 0 )
					_key = value;
				else
					throw new System.ArgumentOutOfRangeException("key", value, "The Key property must be greater than zero.");
			}
		}

		public void AddRelationship( string field, string relationship )
		{
			// StringDictionary throws ArgumentException when the field is already present, and it
			// compares field names without regard to case.
			_relationships.Add( field, relationship );
		}

		public void RemoveRelationship( string field )
		{
			_relationships.Remove(field);
		}

		internal System.Collections.Specialized.StringDictionary Relationship
		{
			get {return _relationships;}
		}
	}
}
