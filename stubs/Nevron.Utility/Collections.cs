// Stand-in for collection, iterator, converter and type-name helpers of the outside
// Nevron.Utility assembly (NList, INIterator, NCompositeConverter, NTypeHelpers), written from the callers.
using System;
using System.Collections;
using System.Text;

namespace Nevron.Utility
{
	#region NList
	/// <summary>
	/// Base of the typed lists: an ordered collection kept in an ArrayList.
	/// </summary>
	[Serializable]
	public abstract class NList : ICollection, ICloneable
	{
		/// <summary>
		/// Gets the number of items.
		/// </summary>
		public int Count
		{
			get { return m_Data.Count; }
		}
		/// <summary>
		/// Gets whether access is synchronized.
		/// </summary>
		public bool IsSynchronized
		{
			get { return m_Data.IsSynchronized; }
		}
		/// <summary>
		/// Gets the object that synchronizes access.
		/// </summary>
		public object SyncRoot
		{
			get { return m_Data.SyncRoot; }
		}
		/// <summary>
		/// Copies the items to an array.
		/// </summary>
		public void CopyTo(Array array, int index)
		{
			m_Data.CopyTo(array, index);
		}
		/// <summary>
		/// Removes the item at the given index.
		/// </summary>
		public void RemoveAt(int index)
		{
			m_Data.RemoveAt(index);
		}
		/// <summary>
		/// Removes all items.
		/// </summary>
		public void Clear()
		{
			m_Data.Clear();
		}
		/// <summary>
		/// Enumerates the items in order.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return m_Data.GetEnumerator();
		}
		/// <summary>
		/// Creates a shallow copy of this list.
		/// </summary>
		public virtual object Clone()
		{
			NList list = (NList)MemberwiseClone();
			list.m_Data = new ArrayList(m_Data);
			return list;
		}

		/// <summary>
		/// The items.
		/// </summary>
		protected ArrayList m_Data = new ArrayList();
	}
	#endregion

	#region INIterator
	/// <summary>
	/// A forward iterator over the objects reachable from a root object.
	/// </summary>
	public interface INIterator
	{
		/// <summary>
		/// Gets or sets the object the iteration starts from.
		/// </summary>
		object RootObject { get; set; }
		/// <summary>
		/// Restarts the iteration.
		/// </summary>
		void Reset();
		/// <summary>
		/// Returns the next object, or null at the end.
		/// </summary>
		object MoveNext();
	}
	#endregion

	#region NCompositeConverter
	/// <summary>
	/// A converter made of a list of converters that are applied in order.
	/// </summary>
	public class NCompositeConverter
	{
		/// <summary>
		/// Gets the converters applied by Convert, in order.
		/// </summary>
		public ArrayList Converters
		{
			get { return m_Converters; }
		}
		/// <summary>
		/// Runs the object through every converter of the list and returns the result
		/// (the object itself when the list is empty).
		/// </summary>
		public virtual object Convert(object obj)
		{
			foreach (NCompositeConverter converter in m_Converters)
				obj = converter.Convert(obj);
			return obj;
		}

		private ArrayList m_Converters = new ArrayList();
	}
	#endregion

	#region NTypeHelpers
	/// <summary>
	/// Type name helpers.
	/// </summary>
	public sealed class NTypeHelpers
	{
		private NTypeHelpers()
		{
		}
		/// <summary>
		/// Makes a readable name from a full type name.
		/// </summary>
		/// <param name="typeName">Full type name, e.g. "Nevron.Dom.NMyNode".</param>
		/// <param name="keepNamespace">True to keep the namespace.</param>
		/// <param name="splitWords">True to put a space before each inner capital letter.</param>
		public static string TypeNameToName(string typeName, bool keepNamespace, bool splitWords)
		{
			if (typeName == null)
				throw new ArgumentNullException("typeName");

			string name = typeName;
			if (!keepNamespace)
				name = name.Substring(Math.Max(name.LastIndexOf('.'), name.LastIndexOf('+')) + 1);
			if (!splitWords)
				return name;

			StringBuilder sb = new StringBuilder();
			for (int i = 0; i < name.Length; i++)
			{
				if (i > 0 && char.IsUpper(name[i]) && char.IsLower(name[i - 1]))
					sb.Append(' ');
				sb.Append(name[i]);
			}
			return sb.ToString();
		}
	}
	#endregion
}
