/*
 * Holds an entity's string fields by name, set one at a time or parsed from '^'-separated
 * name:value pairs, and returns them with single quotes removed.
 */
using System;
using System.Collections;

namespace GarsaVik
{
	public class BRAVALIN_Entity
	{
		private string EntityType;
		private Hashtable FieldValues;

		public BRAVALIN_Entity(){
			this.FieldValues = new Hashtable(); 
		}
		public BRAVALIN_Entity(string type)
		{
			this.EntityType = type;
			this.FieldValues = new Hashtable();
		}
		public BRAVALIN_Entity(string type, string inputstring)
		{
			this.EntityType = type;
			this.FieldValues = new Hashtable();
			this.SetFieldValues(inputstring);
		}

		public void SetFieldValue(string field, string fieldvalue)
		{
			this.FieldValues[field] = fieldvalue;
		}

		public void SetFieldValues(string inputstring)
		{
			String stream = inputstring;
			String [] items, fieldvalue;
			String field, fieldname; 
			int itemno;

			items = stream.Split('^');
			itemno = items.Length;
			try
			{
				// The last '^' piece is never parsed, so input should end with '^': "a:1^b:2^"
				// splits into "a:1", "b:2" and "", and both pairs are stored. A repeated name
				// keeps its last value.
				for(int i = 0; i < itemno - 1; i++ )
				{
					// Only the first colon separates name from value, so a value may contain ':';
					// a piece without a colon stops parsing of all later pairs.
					fieldvalue = items[i].Split(new char[] {':'}, 2);
					field = fieldvalue[0];
					fieldname = fieldvalue[1];
					this.FieldValues[field] = fieldname;

				}
			}
			catch(System.Exception)
			{
			}
		}
		public String GetEntityFieldValue(String fieldname)
		{
			string value = "";
			try
			{
				// A missing name yields null, whose Replace throws, so an absent field comes back
				// as "" just like an empty one.
				value = (string)this.FieldValues[fieldname];
				value = value.Replace("'","");
			}
			catch(System.Exception)
			{
				value = "";
			}
			return value;
		}
	}
}
