using System;
using System.Collections;

namespace ObroVik.MSO
{
	/// <summary>
	/// Full folder names (e.g. "Personal Folders\Inbox") an Outlook bar or folder page is shown for.
	/// </summary>
	public class OBDELIXFolderNamesCollection : CollectionBase
	{
		private object owner;

		public OBDELIXFolderNamesCollection(object owner)
		{
			this.owner = owner;
		}

		public object Owner
		{
			get { return owner; }
		}

		public string this[int index]
		{
			get { return (string)List[index]; }
			set { List[index] = value; }
		}

		public int Add(string folderName)
		{
			return List.Add(folderName);
		}

		public void AddRange(string[] folderNames)
		{
			foreach (string folderName in folderNames)
				List.Add(folderName);
		}

		public int IndexOf(string folderName)
		{
			return List.IndexOf(folderName);
		}

		public void Remove(string folderName)
		{
			int i = IndexOfString(folderName);
			if (i >= 0)
				RemoveAt(i);
		}

		/// <summary>The index of a folder name, compared without case; -1 if it is not there.</summary>
		public int IndexOfString(string folderName)
		{
			for (int i = 0; i < Count; i++)
				if (Globals.CompareOBDELIXStrings(this[i], folderName))
					return i;
			return -1;
		}

		protected override void OnValidate(object value)
		{
			if (!(value is string))
				throw new ArgumentException("The collection holds folder names only.");
		}
	}
}
