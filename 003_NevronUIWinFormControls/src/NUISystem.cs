using System;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Copying and serialization helpers of the controls.
	/// </summary>
	public static class NUISystem
	{
		#region Public Methods
		/// <summary>
		/// Copies every instance field of from into to, except the [NonSerialized] and
		/// [NNonCloneableField] fields.
		/// </summary>
		public static void CopyFields(object from, object to)
		{
			foreach (FieldInfo field in GetFields(from, to))
			{
				if (field.IsNotSerialized || field.IsDefined(typeof(NNonCloneableFieldAttribute), true))
					continue;
				field.SetValue(to, field.GetValue(from));
			}
		}
		/// <summary>
		/// Copies the [NCloneableField] fields of from into to.
		/// </summary>
		public static void CopyCloneableFields(object from, object to)
		{
			foreach (FieldInfo field in GetFields(from, to))
			{
				if (field.IsDefined(typeof(NCloneableFieldAttribute), true))
					field.SetValue(to, field.GetValue(from));
			}
		}
		/// <summary>
		/// Copies the common appearance and behaviour values of one control into another.
		/// </summary>
		public static void CopyControlValues(Control from, Control to)
		{
			if (from == null || to == null)
				return;

			to.Text = from.Text;
			to.Font = from.Font;
			to.ForeColor = from.ForeColor;
			to.BackColor = from.BackColor;
			to.Enabled = from.Enabled;
			to.Size = from.Size;
			to.Dock = from.Dock;
			to.Anchor = from.Anchor;
			to.RightToLeft = from.RightToLeft;
			to.Cursor = from.Cursor;
		}
		/// <summary>
		/// Returns true when any property of the object differs from its default value (a
		/// DefaultValue attribute or a ShouldSerialize method says which).
		/// </summary>
		public static bool ShouldSerializeObject(object obj)
		{
			if (obj == null)
				return false;

			foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(obj))
			{
				if (pd.SerializationVisibility == DesignerSerializationVisibility.Hidden)
					continue;

				if (pd.Attributes[typeof(DefaultValueAttribute)] is DefaultValueAttribute)
				{
					if (pd.ShouldSerializeValue(obj))
						return true;
					continue;
				}

				MethodInfo method = obj.GetType().GetMethod("ShouldSerialize" + pd.Name, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, Type.EmptyTypes, null);
				if (method != null && method.ReturnType == typeof(bool) && (bool)method.Invoke(obj, null))
					return true;
			}
			return false;
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Returns the instance fields of the type of from, its base types included, that to holds
		/// too.
		/// </summary>
		private static System.Collections.ArrayList GetFields(object from, object to)
		{
			System.Collections.ArrayList fields = new System.Collections.ArrayList();
			if (from == null || to == null)
				return fields;

			for (Type type = from.GetType(); type != null && type != typeof(object); type = type.BaseType)
			{
				if (!type.IsInstanceOfType(to))
					continue;
				foreach (FieldInfo field in type.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
					fields.Add(field);
			}
			return fields;
		}
		#endregion
	}
}
