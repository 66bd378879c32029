using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows the load behavior flags as their names and parses that text back.
	/// </summary>
	internal class OBDELIXLoadBehaviorConvertor : EnumConverter
	{
		public OBDELIXLoadBehaviorConvertor() : base(typeof(OBDELIXLoadBehavior))
		{
		}
	}
}
