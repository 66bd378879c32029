using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Globalization;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Image index of a button or ribbon control: -1 shows as "(none)", and the drop-down offers
	/// the indexes of the control's own ImageList or, when it has none, of the module's Images.
	/// </summary>
	internal class AdvancedImageIndexConverter : Int32Converter
	{
		private const string none = "(none)";

		/// <summary>
		/// The image list an index of the edited component refers to.
		/// </summary>
		internal static ImageList GetImageList(ITypeDescriptorContext context)
		{
			if (context == null || context.Instance == null)
				return null;
			PropertyDescriptor pd = TypeDescriptor.GetProperties(context.Instance)["ImageList"];
			ImageList list = pd != null ? pd.GetValue(context.Instance) as ImageList : null;
			if (list == null)
			{
				IDesignerHost host = context.GetService(typeof(IDesignerHost)) as IDesignerHost;
				if (host != null && host.RootComponent != null)
				{
					pd = TypeDescriptor.GetProperties(host.RootComponent)["Images"];
					list = pd != null ? pd.GetValue(host.RootComponent) as ImageList : null;
				}
			}
			return list;
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value is string && (((string)value).Trim().Length == 0 || string.Compare(((string)value).Trim(), none, true) == 0))
				return -1;
			return base.ConvertFrom(context, culture, value);
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string) && value is int && (int)value < 0)
				return none;
			return base.ConvertTo(context, culture, value, destinationType);
		}

		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
		{
			return false;
		}

		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			ArrayList values = new ArrayList();
			values.Add(-1);
			ImageList list = GetImageList(context);
			if (list != null)
			{
				for (int i = 0; i < list.Images.Count; i++)
					values.Add(i);
			}
			return new StandardValuesCollection(values);
		}
	}
}
