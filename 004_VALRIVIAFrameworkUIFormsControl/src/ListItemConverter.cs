using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	internal class ListItemConverter : TypeConverter
	{
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			// Supporting InstanceDescriptor lets the designer write each item as a constructor
			// call.
			if (destinationType == typeof(InstanceDescriptor))
			{
				return(true);
			}
			else
			{
				return(base.CanConvertTo(context, destinationType));
			}
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(InstanceDescriptor))
			{
				ListItem item = (ListItem)value;
				
				// The value is always written as null, so Value is lost after designer
				// serialization and only Text and Enabled remain.
				return new InstanceDescriptor(value.GetType().GetConstructor(new Type[] {typeof(string), typeof(object), typeof(bool)}), new object[] { item.Text, null, item.Enabled}, true);
			}
			else
			{
				return(base.ConvertTo(context, culture, value, destinationType));
			}
		}
	}
}
