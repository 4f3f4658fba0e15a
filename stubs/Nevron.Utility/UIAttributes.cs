// Stand-in for the marker attributes of the outside Nevron.Utility assembly that part 003 puts on
// its members. They carry no behaviour of their own; NUISystem (part 003) reads the two field
// markers when it copies objects.
using System;

namespace Nevron.Utility
{
	#region NObfuscatorVisibleAttribute
	/// <summary>
	/// Marks a member as visible or hidden to an obfuscator.
	/// </summary>
	[AttributeUsage(AttributeTargets.All, AllowMultiple = false, Inherited = true)]
	public sealed class NObfuscatorVisibleAttribute : Attribute
	{
		/// <summary>
		/// Creates the attribute.
		/// </summary>
		public NObfuscatorVisibleAttribute(bool visible)
		{
			m_bVisible = visible;
		}
		/// <summary>
		/// Gets whether the member stays visible.
		/// </summary>
		public bool Visible
		{
			get { return m_bVisible; }
		}
		private bool m_bVisible;
	}
	#endregion

	#region NRunTimeBrowsableAttribute
	/// <summary>
	/// Marks a property as browsable at run time.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property | AttributeTargets.Event, AllowMultiple = false, Inherited = true)]
	public sealed class NRunTimeBrowsableAttribute : Attribute
	{
		/// <summary>
		/// Creates the attribute.
		/// </summary>
		public NRunTimeBrowsableAttribute(bool browsable)
		{
			m_bBrowsable = browsable;
		}
		/// <summary>
		/// Gets whether the property is browsable at run time.
		/// </summary>
		public bool Browsable
		{
			get { return m_bBrowsable; }
		}
		private bool m_bBrowsable;
	}
	#endregion

	#region NDesignOnlyBrowsableAttribute
	/// <summary>
	/// Marks a property as browsable at design time only.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property | AttributeTargets.Event, AllowMultiple = false, Inherited = true)]
	public sealed class NDesignOnlyBrowsableAttribute : Attribute
	{
		/// <summary>
		/// Creates the attribute.
		/// </summary>
		public NDesignOnlyBrowsableAttribute(bool browsable)
		{
			m_bBrowsable = browsable;
		}
		/// <summary>
		/// Gets whether the property is browsable at design time only.
		/// </summary>
		public bool Browsable
		{
			get { return m_bBrowsable; }
		}
		private bool m_bBrowsable;
	}
	#endregion

	#region NCloneableFieldAttribute
	/// <summary>
	/// Marks a field that is copied when a control is updated from another one.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field, AllowMultiple = false, Inherited = true)]
	public sealed class NCloneableFieldAttribute : Attribute
	{
	}
	#endregion

	#region NNonCloneableFieldAttribute
	/// <summary>
	/// Marks a field that is left out when all fields of an object are copied.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field, AllowMultiple = false, Inherited = true)]
	public sealed class NNonCloneableFieldAttribute : Attribute
	{
	}
	#endregion
}

namespace Nevron.Utility.UI
{
	/// <summary>
	/// Marks the outside Nevron.Utility.UI namespace, which part 003 imports and uses nothing of.
	/// </summary>
	public static class NUtilityUINamespace
	{
	}
}

namespace Nevron.UI.WinForm.Docking
{
	/// <summary>
	/// Marks the outside Nevron.UI.WinForm.Docking namespace, which part 003 imports and uses
	/// nothing of.
	/// </summary>
	public static class NDockingNamespace
	{
	}
}
