using System;
using System.Collections;
using System.Text;
using System.Xml;
using System.Web;
using RalteRel.ELinkProvider;

namespace RalteRel.ELinkProvider
{
	public class InsertEntity : DictionaryBase
	{
		private string _target;
		private RalteRel.ELinkProvider.ELinkConnection _connection;
		protected long _key = 0;
		private ArrayList _detail = new ArrayList();
		private ArrayList _users = new ArrayList();
		private Hashtable _attachments = new Hashtable();
		private int _reference = -1;

		/// <summary>
		/// Initializes a new, empty instance of the InsertEntity class.
		/// </summary>
		public InsertEntity() 
		{}

		/// <summary>
		/// Initializes a new instance of this class.
		/// </summary>
		/// <param name="target">The ELink object to create.</param>
		/// <param name="connection">The ELink connection to insert with.</param>
		public InsertEntity(string target, ELinkConnection connection)
		{
			Target = target;
			Connection = connection;
		}

		/// <summary>
		/// Gets or sets the ELink object/target to insert.
		/// </summary>
		public string Target
		{
			get { return _target; }
			set 
			{ 
				if (value != null)
					_target = value.ToUpper(); 
				else
					_target = null;
			}
		}

		/// <summary>
		/// The ELink connection to execute this command with.
		/// </summary>
		public ELinkConnection Connection
		{
			get { return _connection; }
			set { _connection = value; }
		}

		/// <summary>
		/// Gets or sets the system ID associated with the inserted entity, to store a 
		/// reference to entities within the system.
		/// </summary>
		public int Reference
		{
			get { return _reference; }
			set { _reference = value; }
		}

		/// <summary>
		/// Sets a user ID to be associated with the inserted entity. This will replace
		/// the user associations between the entity and other users in the system.
		/// </summary>
		public void AddUser(int userId)
		{
			_users.Add(userId);
		}

		/// <summary>
		/// Removes an already-associated user ID from the inserted entity.
		/// </summary>
		public void RemoveUser(int userId)
		{
			if (_users.Contains(userId))
				_users.Remove(userId);
		}

		/// <summary>
		/// Adds an attachment stored in byte[] form and associates it with the entity
		/// being inserted.
		/// </summary>
		public void AddAttachment(string fileName, byte[] buffer)
		{
			_attachments.Add(fileName, buffer);
		}

		/// <summary>
		/// Gets the number of attachments added to the entity to be inserted.
		/// </summary>
		public int AttachmentCount
		{
			get { return _attachments.Count; }
		}

		/// <summary>
		/// Removes an attachment from the collection of file attachments.
		/// </summary>
		public void RemoveAttachment(string fileName)
		{
			if (_attachments.Contains(fileName))
				_attachments.Remove(fileName);
		}

		/// <summary>
		/// Adds a field/value pair to the hashtable of values.
		/// </summary>
		public void Add(string field, string value)
		{
			Dictionary.Add(field, value);
		}

		/// <summary>
		/// Removes a field/value pair from the hashtable.
		/// </summary>
		public void Remove(string field)
		{
			Dictionary.Remove(field);
		}

		/// <summary>
		/// Decides whether a specified field has been added to this row.
		/// <para>Useful for data-row-update style programming.</para>
		/// </summary>
		/// <param name="field">The field to test for.</param>
		public bool Contains(string field)
		{
			return Dictionary.Contains(field);
		}

		/// <summary>
		/// Gets or sets a field to a new value.
		/// </summary>
		public string this[string field]
		{
			get { return (string) Dictionary[field]; }
			set { Dictionary[field] = value; }
		}

		/// <summary>
		/// Inserts a row of detail information into the collection.
		/// </summary>
		public void InsertDetail(Detail detail)
		{
			_detail.Add(detail);
		}

		/// <summary>
		/// Gets the key for the inserted entity.
		/// </summary>
		public long Insert()
		{
			if (_target == null || _target.Length == 0)
				throw new InvalidOperationException("Target property has not been initialized.");
			if (_connection == null)
				throw new InvalidOperationException("Connection property has not been initialized.");

			StringBuilder sb = new StringBuilder();
			sb.AppendFormat("<elink:edit target=\"{0}\" key=\"{1}\" apply=\"true\">\n", _target, _key.ToString());
			sb.Append("<update datarow=\"0\">\n");
			foreach (string s in Dictionary.Keys)
				sb.AppendFormat("<{0}>{1}</{0}>\n", s, HttpUtility.HtmlEncode(this[s]));
			sb.Append("</update>\n");

			foreach (Detail d in _detail)
				sb.AppendFormat("<insertdetail detail=\"{0}\" detailkey=\"{1}\" />\n", d.Target, d.Key.ToString());
			foreach (Detail d in _detail)
			{
				sb.AppendFormat("<updatedetail detail=\"{0}\" detailkey=\"{1}\">\n", d.Target, d.Key.ToString());
				if (d.Relationship.Keys.Count > 0)
				{
					foreach (string s in d.Relationship.Keys)
						sb.AppendFormat("<{0}>{1}</{0}>\n", s, HttpUtility.HtmlEncode(Convert.ToString(d.Relationship[s])));
				}
				sb.AppendFormat("</updatedetail>\n");
			}

			if (_attachments.Count > 0)
			{
				foreach (string s in _attachments.Keys)
				{
					byte[] buffer = (byte[]) _attachments[s];
					if (buffer.Length > 0)
					{
						string b64 = Convert.ToBase64String(buffer);
						sb.AppendFormat("<insertattachment type=\"1\" path=\"{0}\" />\n", HttpUtility.HtmlEncode(s));
						sb.AppendFormat("<updateattachment EncodingKind=\"MIME64\" key=\"0\">{0}</updateattachment>\n", b64);
					}
				}
			}

			if (_users.Count > 0)
			{
				sb.AppendFormat("<setusers clear=\"true\">\n");
				foreach (int i in _users)
					sb.AppendFormat("<user>{0}</user>\n", i);
				sb.AppendFormat("</setusers>\n");
			}

			if (_reference > -1)
				sb.AppendFormat("<reference>{0}</reference>\n", _reference);

			sb.Append("</elink:edit>\n");
			XmlDocument d1 = _connection.ExecuteSoapCommand(sb.ToString());
			XmlNamespaceManager nsm = new XmlNamespaceManager(d1.NameTable);
			nsm.AddNamespace("elink", "http://www.elinksuite.com");

			XmlNode n = d1.SelectSingleNode("//elink:edit", nsm);
			_key = Int64.Parse(n.Attributes["key"].Value);
			return _key;
		}
	}
}
