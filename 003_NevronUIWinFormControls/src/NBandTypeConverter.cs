/*
 * Lets the designer serialize an NBand as a call to its parameterless constructor.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Reflection;

namespace Nevron.UI.WinForm.Controls;

internal class NBandTypeConverter : TypeConverter
{
	public override bool CanConvertTo(ITypeDescriptorContext context, Type destType)
	{
		if (destType == typeof(InstanceDescriptor))
		{
			return true;
		}
		return base.CanConvertTo(context, destType);
	}

	public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destType)
	{
		if (destType == typeof(InstanceDescriptor))
		{
			System.Reflection.ConstructorInfo constructor = typeof(NBand).GetConstructor(System.Type.EmptyTypes);
			// isComplete is false, so the serializer still writes the band's properties after
			// creating it. Any other destination type goes to the base converter.
			return new System.ComponentModel.Design.Serialization.InstanceDescriptor(constructor, null, isComplete: false);
		}
		return base.ConvertTo(context, culture, value, destType);
	}
}
