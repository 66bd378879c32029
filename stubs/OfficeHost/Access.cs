// Office stand-in host: what Access answers about the database the user opened and the objects
// open in it (the last one opened is the active one), which add-ins read on a timer as Access
// raises no events. The commands opendb <file>, closedb, openobject <type> <name> and
// closeobject [<name>] stand for what the user does.
using System;
using System.Collections;
using System.IO;

namespace OfficeHost
{
	public partial class OfficeApplication
	{
		/// <summary>
		/// Access's object types (acTable ... acModule) by their names in the commands.
		/// </summary>
		private static readonly string[] objectTypes = { "table", "query", "form", "report", "macro", "module" };

		private string database = "";
		private readonly ArrayList openObjects = new ArrayList();

		public CurrentProject CurrentProject { get { return new CurrentProject(database); } }

		/// <summary>
		/// The active object (type and name), the last one opened; null when none is open.
		/// </summary>
		private string[] ActiveObject { get { return openObjects.Count > 0 ? (string[])openObjects[openObjects.Count - 1] : null; } }

		public string CurrentObjectName { get { return ActiveObject != null ? ActiveObject[1] : ""; } }

		/// <summary>
		/// The active object's type, -1 when none is open.
		/// </summary>
		public int CurrentObjectType { get { return ActiveObject != null ? Array.IndexOf(objectTypes, ActiveObject[0]) : -1; } }

		/// <summary>
		/// acSysCmdGetObjectState (10): acObjStateOpen (1) for an open object of the type and name
		/// given, else 0.
		/// </summary>
		public object SysCmd(int Action, object Argument2, object Argument3)
		{
			if (Action != 10) throw new ArgumentException("SysCmd action not supported here: " + Action);
			string[] o = OpenObjectNamed(Convert.ToString(Argument3));
			return o != null && Array.IndexOf(objectTypes, o[0]) == Convert.ToInt32(Argument2) ? 1 : 0;
		}

		internal void OpenDatabase(string file)
		{
			CloseDatabase();
			database = Path.GetFullPath(file);
			Host.Log("database opened: " + database);
		}

		internal void CloseDatabase()
		{
			if (database == "") return;
			Host.Log("database closed: " + database);
			database = "";
			openObjects.Clear();
		}

		internal void OpenObject(string type, string objectName)
		{
			if (database == "") throw new InvalidOperationException("no database is open");
			if (Array.IndexOf(objectTypes, type.ToLowerInvariant()) < 0) throw new ArgumentException("not an object type: " + type);
			// an object opened again becomes the active one
			openObjects.Remove(OpenObjectNamed(objectName));
			openObjects.Add(new string[] { type.ToLowerInvariant(), objectName });
			Host.Log(type.ToLowerInvariant() + " opened: " + objectName);
		}

		/// <summary>
		/// Closes the object of that name, or the active one.
		/// </summary>
		internal void CloseObject(string objectName)
		{
			string[] o = objectName == "" ? ActiveObject : OpenObjectNamed(objectName);
			if (o == null) throw new ArgumentException("no open object " + objectName);
			openObjects.Remove(o);
			Host.Log(o[0] + " closed: " + o[1]);
		}

		private string[] OpenObjectNamed(string objectName)
		{
			foreach (string[] o in openObjects)
				if (String.Compare(o[1], objectName, true) == 0) return o;
			return null;
		}
	}

	/// <summary>
	/// Access's CurrentProject: the open database, if any.
	/// </summary>
	public class CurrentProject
	{
		internal CurrentProject(string fullName) { FullName = fullName; }

		public bool IsConnected { get { return FullName != ""; } }
		public string FullName { get; private set; }
	}
}
