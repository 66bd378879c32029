// Stand-in for ObroVik.Outlook.SecurityManager, the framework maker's separate product that turns
// off Outlook's object-model security prompts, which cannot be had here. The stand-in host shows
// no such prompt, so every check allows and the switch is only kept. Members as 002 calls them.
namespace ObroVik.Outlook
{
	/// <summary>What Check answers (002 uses both spellings of the one enum).</summary>
	public enum OSMResult
	{
		osmAllow = 0,
		ra_Denied = 1
	}

	/// <summary>The kind of prompt that Check is asked about.</summary>
	public enum OSMWarningKind
	{
		osmOOM = 0,
		Send = 1
	}

	public class SecurityManager
	{
		/// <summary>Whether Outlook's object-model prompts are switched off.</summary>
		public bool DisableOOMWarnings { get; set; }

		/// <summary>The stand-in host never prompts, so every kind is allowed.</summary>
		public OSMResult Check(OSMWarningKind kind)
		{
			return OSMResult.osmAllow;
		}
	}
}
