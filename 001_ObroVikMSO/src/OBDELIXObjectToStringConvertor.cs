using System;
using System.ComponentModel;
using System.Globalization;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows an object property (such as a shortcut's target) as its text; a string typed in
	/// becomes the value.
	/// </summary>
	internal class OBDELIXObjectToStringConvertor : TypeConverter
	{
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value is string)
				return ((string)value).Length == 0 ? null : value;
			return base.ConvertFrom(context, culture, value);
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string))
				return value == null ? string.Empty : value.ToString();
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
}
