using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Paints the picked image next to an image index in the property grid and its drop-down; the
	/// image comes from the list AdvancedImageIndexConverter finds.
	/// </summary>
	internal class OBDELIXImageIndexEditor : UITypeEditor
	{
		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override void PaintValue(PaintValueEventArgs e)
		{
			if (!(e.Value is int))
				return;
			int index = (int)e.Value;
			ImageList list = AdvancedImageIndexConverter.GetImageList(e.Context);
			if (list != null && index >= 0 && index < list.Images.Count)
				e.Graphics.DrawImage(list.Images[index], e.Bounds);
		}
	}
}
