using System;
using System.ComponentModel;
using System.Globalization;

namespace ObroVik.MSO
{
	/// <summary>
	/// A string converter that keeps the text last typed into the property grid in NewValue, so
	/// the designer can check it in ComponentChanging before it is set; the designer clears it.
	/// </summary>
	internal class OBDELIXForCheckingPurposesConverter : StringConverter
	{
		private string newValue = string.Empty;

		public string NewValue
		{
			get { return this.newValue; }
			set { this.newValue = value; }
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			if (value is string)
			{
				this.newValue = (string)value;
				return value;
			}
			return base.ConvertFrom(context, culture, value);
		}
	}
}
