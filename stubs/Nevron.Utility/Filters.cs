// Stand-in for the filter types of the outside Nevron.Utility assembly (INFilter, NFilter,
// NAndFilter, NNotFilter, NTrueFilter), written from what the project's code calls.
using System;
using System.Collections;

namespace Nevron.Utility
{
	#region INFilter
	/// <summary>
	/// A predicate over objects.
	/// </summary>
	public interface INFilter
	{
		/// <summary>
		/// Returns true when the object passes the filter.
		/// </summary>
		bool Filter(object obj);
	}
	#endregion

	#region NFilter
	/// <summary>
	/// Base class of the filters.
	/// </summary>
	[Serializable]
	public abstract class NFilter : INFilter
	{
		/// <summary>
		/// Returns true when the object passes the filter.
		/// </summary>
		public abstract bool Filter(object obj);
	}
	#endregion

	#region NTrueFilter
	/// <summary>
	/// A filter that every object passes.
	/// </summary>
	[Serializable]
	public class NTrueFilter : NFilter
	{
		/// <summary>
		/// Always true.
		/// </summary>
		public override bool Filter(object obj)
		{
			return true;
		}
	}
	#endregion

	#region NAndFilter
	/// <summary>
	/// Passes an object when every added filter passes it.
	/// </summary>
	[Serializable]
	public class NAndFilter : NFilter
	{
		/// <summary>
		/// Adds a filter.
		/// </summary>
		public void Add(NFilter filter)
		{
			if (filter == null)
				throw new ArgumentNullException("filter");
			m_Filters.Add(filter);
		}
		/// <summary>
		/// True when all added filters pass the object.
		/// </summary>
		public override bool Filter(object obj)
		{
			foreach (NFilter filter in m_Filters)
			{
				if (!filter.Filter(obj))
					return false;
			}
			return true;
		}

		private ArrayList m_Filters = new ArrayList();
	}
	#endregion

	#region NNotFilter
	/// <summary>
	/// Inverts another filter.
	/// </summary>
	[Serializable]
	public class NNotFilter : NFilter
	{
		/// <summary>
		/// Creates a filter passing what the given filter rejects.
		/// </summary>
		public NNotFilter(NFilter filter)
		{
			if (filter == null)
				throw new ArgumentNullException("filter");
			m_Filter = filter;
		}
		/// <summary>
		/// True when the inner filter rejects the object.
		/// </summary>
		public override bool Filter(object obj)
		{
			return !m_Filter.Filter(obj);
		}

		private NFilter m_Filter;
	}
	#endregion
}
