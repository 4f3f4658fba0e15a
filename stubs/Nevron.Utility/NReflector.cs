// Stand-in for the reflection helpers of the outside Nevron.Utility assembly (NReflector and its
// flag enums), written from the callers: deep clone, property and field value swaps, and the
// field restore that undo/redo rests on.
using System;
using System.Collections;
using System.Globalization;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;

namespace Nevron.Utility
{
	#region NReflectorFlags
	/// <summary>
	/// Selects fields by visibility and by instance/static.
	/// </summary>
	[Flags]
	public enum NReflectorFlags
	{
		Public = 1,
		NonPublic = 2,
		Instance = 4,
		Static = 8
	}
	#endregion

	#region NReflectionMemberFilterFlags
	/// <summary>
	/// Selects fields by visibility and by instance/static (same values as NReflectorFlags).
	/// </summary>
	[Flags]
	public enum NReflectionMemberFilterFlags
	{
		Public = 1,
		NonPublic = 2,
		InstanceField = 4,
		StaticField = 8
	}
	#endregion

	#region NReflector
	/// <summary>
	/// Reflection helpers. Fields marked [NReferenceField] or [NonSerialized] are never carried by a clone or a restore.
	/// </summary>
	public sealed class NReflector
	{
		private NReflector()
		{
		}

		#region Cloning

		/// <summary>
		/// Creates a deep copy of an object: same runtime type, no shared mutable state.
		/// Objects shared inside the original stay shared inside the copy.
		/// </summary>
		public static object DeepClone(object obj)
		{
			return DeepClone(obj, NReflectorFlags.Public | NReflectorFlags.NonPublic | NReflectorFlags.Instance, 0);
		}
		/// <summary>
		/// Creates a deep copy of an object, carrying the instance fields selected by <paramref name="include"/>;
		/// those also selected by <paramref name="byReference"/> are copied as references, not cloned.
		/// </summary>
		public static object DeepClone(object obj, NReflectorFlags include, NReflectorFlags byReference)
		{
			return new Cloner(include, byReference).Clone(obj);
		}
		/// <summary>
		/// Copies the instance fields selected by <paramref name="include"/> from source to target
		/// (deep copies, except for the fields also selected by <paramref name="byReference"/>).
		/// Static fields and the target's [NReferenceField] / [NonSerialized] fields are left as they are.
		/// </summary>
		public static void DeepCopyFields(object source, object target, object context, NReflectorFlags include, NReflectorFlags byReference)
		{
			if (source == null || target == null)
				throw new ArgumentNullException(source == null ? "source" : "target");
			if (!source.GetType().IsInstanceOfType(target))
				throw new ArgumentException("The target must be of the source type.");

			Cloner cloner = new Cloner(include, byReference);
			foreach (FieldInfo field in GetInstanceFields(source.GetType()))
			{
				if (cloner.Carries(field))
					field.SetValue(target, cloner.CopyValue(field, field.GetValue(source)));
			}
		}
		/// <summary>
		/// Copies fields as the NReflectorFlags overload does.
		/// </summary>
		public static void DeepCopyFields(object source, object target, object context, NReflectionMemberFilterFlags include, NReflectionMemberFilterFlags byReference)
		{
			DeepCopyFields(source, target, context, (NReflectorFlags)include, (NReflectorFlags)byReference);
		}

		#endregion

		#region Properties and fields

		/// <summary>
		/// Returns a deep copy of the current value of a public property.
		/// </summary>
		public static object GetPropertyValueCopy(object instance, string propertyName)
		{
			return DeepClone(GetProperty(instance, propertyName).GetValue(instance, null));
		}
		/// <summary>
		/// Sets a public property and returns its previous value.
		/// </summary>
		public static object ReplacePropertyValue(object instance, string propertyName, object value)
		{
			PropertyInfo property = GetProperty(instance, propertyName);
			object oldValue = property.GetValue(instance, null);
			property.SetValue(instance, value, null);
			return oldValue;
		}
		/// <summary>
		/// Returns a deep copy of the current value of a field (any visibility, declared on the type or a base type).
		/// </summary>
		public static object GetFieldValueCopy(object instance, string fieldName)
		{
			return DeepClone(GetField(instance, fieldName).GetValue(instance));
		}
		/// <summary>
		/// Sets a field (any visibility, declared on the type or a base type) and returns its previous value.
		/// </summary>
		public static object ReplaceFieldValue(object instance, string fieldName, object value)
		{
			FieldInfo field = GetField(instance, fieldName);
			object oldValue = field.GetValue(instance);
			field.SetValue(instance, value);
			return oldValue;
		}

		#endregion

		#region References

		/// <summary>
		/// Passes the provider to a reference holder.
		/// </summary>
		public static void UpdateReferences(object obj, INReferenceProvider provider)
		{
			INReferenceHolder holder = obj as INReferenceHolder;
			if (holder != null)
				holder.UpdateReferences(provider);
		}
		/// <summary>
		/// Lets the reference holders held in the fields of an object re-create their non serialized members.
		/// </summary>
		public static void CreateNonSerializedObjects(object obj)
		{
			if (obj == null)
				return;

			foreach (FieldInfo field in GetInstanceFields(obj.GetType()))
			{
				if (IsReferenceField(field))
					continue;
				INReferenceHolder holder = field.GetValue(obj) as INReferenceHolder;
				if (holder != null && holder != obj)
					holder.CreateNonSerializedObjects();
			}
		}

		#endregion

		#region Implementation

		private static Hashtable s_Fields = new Hashtable();
		private static Hashtable s_Shared = new Hashtable();

		private static PropertyInfo GetProperty(object instance, string propertyName)
		{
			if (instance == null)
				throw new ArgumentNullException("instance");
			PropertyInfo property = instance.GetType().GetProperty(propertyName, BindingFlags.Public | BindingFlags.Instance);
			if (property == null)
				throw new ArgumentException("No public property " + propertyName + " in " + instance.GetType());
			return property;
		}
		private static FieldInfo GetField(object instance, string fieldName)
		{
			if (instance == null)
				throw new ArgumentNullException("instance");
			for (Type type = instance.GetType(); type != null; type = type.BaseType)
			{
				FieldInfo field = type.GetField(fieldName, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.DeclaredOnly);
				if (field != null)
					return field;
			}
			throw new ArgumentException("No field " + fieldName + " in " + instance.GetType());
		}
		private static ArrayList GetInstanceFields(Type type)
		{
			lock (s_Fields)
			{
				ArrayList fields = (ArrayList)s_Fields[type];
				if (fields == null)
				{
					fields = new ArrayList();
					for (Type t = type; t != null; t = t.BaseType)
						fields.AddRange(t.GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.DeclaredOnly));
					s_Fields[type] = fields;
				}
				return fields;
			}
		}
		private static bool IsReferenceField(FieldInfo field)
		{
			return field.IsNotSerialized || field.IsDefined(typeof(NReferenceFieldAttribute), true);
		}
		private static bool Matches(FieldInfo field, NReflectorFlags flags)
		{
			NReflectorFlags visibility = field.IsPublic ? NReflectorFlags.Public : NReflectorFlags.NonPublic;
			NReflectorFlags scope = field.IsStatic ? NReflectorFlags.Static : NReflectorFlags.Instance;
			return (flags & visibility) != 0 && (flags & scope) != 0;
		}
		private static bool IsShared(Type type)
		{
			lock (s_Shared)
			{
				object shared = s_Shared[type];
				if (shared == null)
					s_Shared[type] = shared = ComputeIsShared(type);
				return (bool)shared;
			}
		}
		private static bool ComputeIsShared(Type type)
		{
			// Immutable values and objects that wrap outside resources (all those with a finalizer)
			// are shared, not copied.
			MethodInfo finalizer = type.GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance);
			return (finalizer != null && finalizer.DeclaringType != typeof(object)) || type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal)
				|| type == typeof(DateTime) || type == typeof(TimeSpan) || type == typeof(Guid)
				|| typeof(Delegate).IsAssignableFrom(type) || typeof(MemberInfo).IsAssignableFrom(type)
				|| typeof(MarshalByRefObject).IsAssignableFrom(type) || typeof(CultureInfo).IsAssignableFrom(type)
				|| typeof(Pointer).IsAssignableFrom(type);
		}

		/// <summary>
		/// One deep copy: remembers the copies made, so shared objects stay shared.
		/// </summary>
		private class Cloner
		{
			public Cloner(NReflectorFlags include, NReflectorFlags byReference)
			{
				m_Include = include;
				m_ByReference = byReference;
			}
			public bool Carries(FieldInfo field)
			{
				return !field.IsStatic && Matches(field, m_Include) && !IsReferenceField(field);
			}
			public object CopyValue(FieldInfo field, object value)
			{
				return Matches(field, m_ByReference) ? value : Clone(value);
			}
			public object Clone(object obj)
			{
				if (obj == null || IsShared(obj.GetType()))
					return obj;
				object copy = m_Copies[obj];
				if (copy != null)
					return copy;

				Type type = obj.GetType();
				Array array = obj as Array;
				if (array != null)
				{
					Array arrayCopy = (Array)array.Clone();
					m_Copies[obj] = arrayCopy;
					if (!IsShared(type.GetElementType()))
					{
						int[] index = new int[array.Rank];
						for (int i = 0; i < array.Length; i++)
						{
							int rest = i;
							for (int d = array.Rank - 1; d >= 0; d--)
							{
								int length = array.GetLength(d);
								index[d] = array.GetLowerBound(d) + rest % length;
								rest /= length;
							}
							arrayCopy.SetValue(Clone(array.GetValue(index)), index);
						}
					}
					return arrayCopy;
				}

				copy = FormatterServices.GetUninitializedObject(type);
				m_Copies[obj] = copy;
				foreach (FieldInfo field in GetInstanceFields(type))
				{
					if (Carries(field))
						field.SetValue(copy, CopyValue(field, field.GetValue(obj)));
				}
				return copy;
			}

			private NReflectorFlags m_Include;
			private NReflectorFlags m_ByReference;
			private Hashtable m_Copies = new Hashtable(new IdentityComparer());
		}

		private class IdentityComparer : IEqualityComparer
		{
			public new bool Equals(object x, object y)
			{
				return object.ReferenceEquals(x, y);
			}
			public int GetHashCode(object obj)
			{
				return RuntimeHelpers.GetHashCode(obj);
			}
		}

		#endregion
	}
	#endregion
}
