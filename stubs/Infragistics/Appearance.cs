// Stand-in for the Infragistics UI library (commercial, served by no registry): the appearance
// object that the designer files fill in. Only the members the repository calls.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
	/// <summary>Font and image that an Ultra control shows.</summary>
	public class Appearance
	{
		private FontData _fontData = new FontData();

		public FontData FontData
		{
			get { return _fontData; }
		}

		/// <summary>An Image, or null.</summary>
		public object Image;

		/// <summary>Applies the font and image to the control that shows this appearance.</summary>
		internal void ApplyTo(Control control)
		{
			control.Font = _fontData.ToFont(control.Font);
			ButtonBase button = control as ButtonBase;
			if (button != null && Image is Image)
			{
				button.Image = (Image) Image;
				button.ImageAlign = ContentAlignment.MiddleLeft;
			}
		}
	}

	/// <summary>The font part of an Appearance; unset members keep the control's own font.</summary>
	public class FontData
	{
		public string Name;
		public float SizeInPoints;
		/// <summary>"True", "False" or null for the control's own weight.</summary>
		public string BoldAsString;

		internal Font ToFont(Font font)
		{
			FontStyle style = font.Style;
			if (BoldAsString != null)
				style = bool.Parse(BoldAsString) ? style | FontStyle.Bold : style & ~FontStyle.Bold;
			return new Font(Name != null ? Name : font.Name, SizeInPoints > 0 ? SizeInPoints : font.SizeInPoints, style);
		}
	}
}
