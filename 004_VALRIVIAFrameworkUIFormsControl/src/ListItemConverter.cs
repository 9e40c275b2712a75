/*
 * Lets the designer write a ListItem as a call to its three-argument constructor. CanConvertTo
 * reports InstanceDescriptor as a target, and ConvertTo builds the descriptor from the item. Other
 * targets fall back to the base converter.
 */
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
				// Selected is not passed to the constructor, so a recreated item starts
				// unselected. The final true marks the descriptor as complete.
				ListItem item = (ListItem)value;
				
				// Text, Value and Enabled are written, so all three remain after designer
				// serialization.
				return new InstanceDescriptor(value.GetType().GetConstructor(new Type[] {typeof(string), typeof(object), typeof(bool)}), new object[] { item.Text, item.Value, item.Enabled}, true);
			}
			else
			{
				return(base.ConvertTo(context, culture, value, destinationType));
			}
		}
	}
}
