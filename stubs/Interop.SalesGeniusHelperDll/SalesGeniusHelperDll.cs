// Stand-in for the 002 add-in's COM helper DLL (SalesGeniusHelperDll), which cannot be had here.
// Its classes carry the ProgIds that 002's CreateObject calls use and read the stand-in Outlook
// host's objects late-bound, as the helper reads MAPI: an address entry's SMTP address, a mail's
// bodies, the session's address lists and a restricted table of their entries. Only the members
// that 002 calls.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace Interop.SalesGeniusHelperDll
{
	static class Mapi
	{
		public const int PR_DISPLAY_NAME = 0x3001001E, PR_EMAIL_ADDRESS = 0x3003001E, PR_GIVEN_NAME = 0x3A06001E,
			PR_SURNAME = 0x3A11001E, PR_ANR = 0x360C001E, PR_SMTP_ADDRESS = 0x39FE001E;
		public const int RES_PROPERTY = 4;

		/// <summary>A property of an Outlook address entry by its MAPI tag.</summary>
		public static object Prop(dynamic entry, int tag)
		{
			string name = entry.Name;
			int space = name.LastIndexOf(' ');
			switch (tag)
			{
				case PR_DISPLAY_NAME: return name;
				case PR_EMAIL_ADDRESS: return entry.Address;
				case PR_SMTP_ADDRESS: return entry.Type == "EX" ? entry.GetExchangeUser().PrimarySmtpAddress : entry.Address;
				case PR_GIVEN_NAME: return space < 0 ? name : name.Substring(0, space);
				case PR_SURNAME: return space < 0 ? "" : name.Substring(space + 1);
			}
			return "";
		}

		public static COMException NotFound()
		{
			return new COMException("MAPI_E_NOT_FOUND", unchecked((int)0x8004010F));
		}
	}

	[ProgId("SalesGeniusHelperDll.SGMapiUtils")]
	public class MAPIUtils
	{
		public object HrGetOneProp(object MAPIProp, int PropTag)
		{
			object value = Mapi.Prop(MAPIProp, PropTag);
			if (value as string == "")
				throw Mapi.NotFound();
			return value;
		}

		/// <summary>Releases what the helper holds of MAPI: nothing here.</summary>
		public void Cleanup()
		{
		}
	}

	[ProgId("SalesGeniusHelperDll.SGSafeMailItem")]
	public class SafeMailItem
	{
		public object Item { get; set; }
		public string HTMLBody { get { return ((dynamic)Item).HTMLBody; } }
		public string Body { get { return ((dynamic)Item).Body; } }
	}

	[ProgId("SalesGeniusHelperDll.SGRDOSession")]
	public class RDOSession
	{
		/// <summary>The session's MAPI object: in the stand-in host, its NameSpace.</summary>
		public object MAPIOBJECT { get; set; }
		public RDOAddressBook AddressBook { get { return new RDOAddressBook(this); } }
	}

	public class RDOAddressBook
	{
		readonly RDOSession session;
		internal RDOAddressBook(RDOSession session) { this.session = session; }

		public RDOAddressLists AddressLists(bool Refresh = false)
		{
			dynamic lists = ((dynamic)session.MAPIOBJECT).AddressLists;
			var all = new List<RDOAddressList>();
			for (int i = 1; i <= (int)lists.Count; i++)
				all.Add(new RDOAddressList(lists.Item(i)));
			return new RDOAddressLists(all);
		}
	}

	public class RDOAddressLists
	{
		readonly List<RDOAddressList> lists;
		internal RDOAddressLists(List<RDOAddressList> lists) { this.lists = lists; }

		public int Count { get { return lists.Count; } }

		/// <summary>A list by its name or by its position from 0.</summary>
		public RDOAddressList Item(object Index)
		{
			RDOAddressList list = Index is string ? lists.FirstOrDefault(l => string.Equals(l.Name, (string)Index, StringComparison.OrdinalIgnoreCase))
				: lists.ElementAtOrDefault(Convert.ToInt32(Index));
			if (list == null)
				throw Mapi.NotFound();
			return list;
		}
	}

	public class RDOAddressList
	{
		readonly dynamic list;
		internal RDOAddressList(object list) { this.list = list; }

		public string Name { get { return list.Name; } }
		public RDOAddressEntries AddressEntries { get { return new RDOAddressEntries(list.AddressEntries); } }
	}

	public class RDOAddressEntries
	{
		internal readonly List<object> Entries = new List<object>();

		internal RDOAddressEntries(dynamic entries)
		{
			for (int i = 1; i <= (int)entries.Count; i++)
				Entries.Add(entries.Item(i));
		}

		public int Count { get { return Entries.Count; } }
	}

	/// <summary>A table over address entries, with a filter and the columns that GetRow returns.</summary>
	[ProgId("SalesGeniusHelperDll.SGMAPITable")]
	public class MAPITable
	{
		readonly TableFilter filter;
		List<object> rows = new List<object>();
		int position;

		public MAPITable() { filter = new TableFilter(this); }

		public object Item
		{
			set { rows = ((RDOAddressEntries)value).Entries.ToList(); filter.All = rows; position = 0; }
		}

		public TableFilter Filter { get { return filter; } }
		public object Columns { get; set; }

		internal void Show(List<object> shown) { rows = shown; position = 0; }

		public void GoToFirst() { position = 0; }

		/// <summary>The next row's values in the order of Columns, or Nothing past the last row.</summary>
		public object GetRow()
		{
			if (position >= rows.Count)
				return null;
			object entry = rows[position++];
			return ((object[])Columns).Select(tag => Mapi.Prop(entry, Convert.ToInt32(tag))).ToArray();
		}
	}

	public class TableFilter
	{
		readonly MAPITable table;
		RestrictionProperty restriction;
		internal List<object> All = new List<object>();

		internal TableFilter(MAPITable table) { this.table = table; }

		public void Clear()
		{
			restriction = null;
			table.Show(All);
		}

		public object SetKind(int Kind)
		{
			if (Kind != Mapi.RES_PROPERTY)
				throw new COMException("MAPI_E_TOO_COMPLEX", unchecked((int)0x80040117));
			return restriction = new RestrictionProperty();
		}

		/// <summary>Keeps the rows whose property equals the value; for PR_ANR, whose name or address begins with it.</summary>
		public void Restrict()
		{
			string value = Convert.ToString(restriction.lpProp);
			Func<object, bool> match = restriction.ulPropTag == Mapi.PR_ANR
				? (Func<object, bool>)(e => ((string)Mapi.Prop(e, Mapi.PR_DISPLAY_NAME)).StartsWith(value, StringComparison.OrdinalIgnoreCase)
					|| ((string)Mapi.Prop(e, Mapi.PR_EMAIL_ADDRESS)).StartsWith(value, StringComparison.OrdinalIgnoreCase))
				: e => string.Equals(Convert.ToString(Mapi.Prop(e, restriction.ulPropTag)), value, StringComparison.OrdinalIgnoreCase);
			table.Show(All.Where(match).ToList());
		}
	}

	public class RestrictionProperty
	{
		public int ulPropTag { get; set; }
		public int relop { get; set; }
		public object lpProp { get; set; }
	}
}
