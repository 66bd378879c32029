using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Turns a .NET image into the OLE picture the ribbon's image callbacks return.
	/// </summary>
	internal sealed class PictureConverter : AxHost
	{
		private PictureConverter() : base(String.Empty) {}

		internal static IPictureDisp ImageToPictureDisp(Image image)
		{
			return GetIPictureDispFromPicture(image) as IPictureDisp;
		}
	}
}
