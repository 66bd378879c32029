using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows the host application flags as their names ("ohaExcel, ohaWord") and parses that text back.
	/// </summary>
	internal class OBDELIXHostAppSetConvertor : EnumConverter
	{
		public OBDELIXHostAppSetConvertor() : base(typeof(OBDELIXOfficeHostApp))
		{
		}
	}
}
