using System;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// An element index provides a steady and fast way to retrieve
	/// element by id and unique id
	/// </summary>
	public class NElementIndex
	{
		#region Constructors
		/// <summary>
		/// Ids start at 0. The value -1 marks an element that is not registered.
		/// </summary>
		public NElementIndex()
		{
			m_IdIndex = new Hashtable();
			m_UniqueIdIndex = new Hashtable();

			m_nFirstAvailableId = 0;
		}
		#endregion

		#region Methods

		public virtual INElement GetElementFromId(int id)
		{
			return m_IdIndex[id] as INElement;
		}

		public virtual INElement GetElementFromUniqueId(Guid uid)
		{
			return m_UniqueIdIndex[uid] as INElement;
		}

		/// <summary>
		/// Registers the element and its whole subtree, and always gives each of them a fresh id,
		/// overwriting any id they already had.
		/// </summary>
		public virtual void RegisterElement(INElement element)
		{
			if(element == null)
				throw new ArgumentNullException("element");

			// create a complete list of elements that you must register
			NElementList list = new NElementList();
			list.Add(element);
			
			// if this element is a container - register its descendants
			INElementContainer container = element as INElementContainer;
			if(container != null)
			{
				// register the descendants
				list.AddRange(container.Descendants(null, -1));

			}

			// now go for a second pass through the graph and check if all elements and their descendants 
			// have valid unique ids - if not - an exception is thrown
			int count = list.Count;
			// Every unique id is checked before anything is indexed, so an empty Guid throws with
			// the index still unchanged.
			for(int i = 0; i < count; i++)
			{
				element = list[i];

				if(element.UniqueId.Equals(Guid.Empty))
					throw new Exception("The element or one of its descendants has an invalid unique id");
			}

			// second pass - do the actual indexing
			for(int i = 0; i < count; i++)
			{
				element = list[i];

				int id = QueryNextAvailableId();
				Guid uid = element.UniqueId;

				// add to both indices
				m_IdIndex[id] = element;
				// A duplicate unique id replaces the earlier entry, so only the last element with
				// that Guid can be found.
				m_UniqueIdIndex[uid] = element;

				// assign the new id to the element
				element.Id = id;
			}
		}

		public virtual void UnregisterElement(INElement element)
		{
			if(element == null)
				throw new ArgumentNullException("element");

			
			// create a complete list of elements that you must register
			NElementList list = new NElementList();
			list.Add(element);
			
			// if this element is a container - register its descendants
			INElementContainer container = element as INElementContainer;
			if(container != null)
			{
				// register the descendants
				list.AddRange(container.Descendants(null, -1));

			}

			// enumarate all elements in the hierarchy
			int count = list.Count;
			for(int i = 0; i < count; i++)
			{
				element = list[i];

				int curId = element.Id;
				Guid curUid = element.UniqueId;

				// An element not registered under its id here is left alone.
				if(m_IdIndex[curId] != element)
					continue;

				// Remove the element from the internal index
				m_IdIndex.Remove(curId);
				m_UniqueIdIndex.Remove(curUid);

				// reset the id of the element
				element.Id = -1;
				
				// set m_nFirstAvailableId to point to the freed id
				if(m_nFirstAvailableId > curId)
					m_nFirstAvailableId = curId;
			}
		}

		public virtual bool ContainsElementWithId(int id)
		{
			return m_IdIndex.ContainsKey(id);
		}

		public virtual bool ContainsElementWithUniqueId(Guid uid)
		{
			return m_UniqueIdIndex.ContainsKey(uid);
			
		}

		/// <summary>
		/// Returns the lowest unused id at or after the scan start and moves the start past it. For
		/// example, with ids 0 and 1 taken, it returns 2 and the start becomes 3.
		/// </summary>
		public virtual int QueryNextAvailableId()
		{
			// store current first available id
			int nCurrent = m_nFirstAvailableId;

			// find the first available id
			while(m_IdIndex.ContainsKey(nCurrent))
				nCurrent++;

			// save the next first available id
			m_nFirstAvailableId = nCurrent + 1;
			
			return nCurrent;
		}

		/// <summary>
		/// Clears both Id and UniqueId tables
		/// </summary>
		public virtual void Clear()
		{
			// The next-id counter is not reset here, so ids keep rising after Clear.
			m_IdIndex.Clear();
			m_UniqueIdIndex.Clear();
		}
		
		public virtual void Rebuild(INElement element)
		{
			if(element == null)
				throw new ArgumentNullException("element");

			// create a complete list of elements that you must register
			NElementList list = new NElementList();
			list.Add(element);
			
			// if this element is a container - register its descendants
			INElementContainer container = element as INElementContainer;
			if(container != null)
			{
				// register the descendants
				list.AddRange(container.Descendants(null, -1));

			}

			int count = list.Count;
			for(int i = 0; i < count; i++)
			{
				element = list[i];

				if(element.UniqueId.Equals(Guid.Empty))
					throw new Exception("The element or one of its descendants has an invalid unique id");

				// Rebuild keeps the existing ids, so every element must already carry one.
				if(element.Id == -1)
					throw new Exception("The element or one of its descendants has an invalid id");
			}

			// Clear all tables
			m_IdIndex.Clear();
			m_UniqueIdIndex.Clear();

			// rebuild the index
			for(int i = 0; i < count; i++)
			{
				element = list[i];

				// get the components of the key
				int id = element.Id;
				Guid uid = element.UniqueId;

				// add to both indices
				m_IdIndex[id] = element;
				m_UniqueIdIndex[uid] = element;
			}

			// update m_nFirstAvailableId
			m_nFirstAvailableId = 0;
			// The counter is set to the first gap in the rebuilt ids. For example, ids 0, 1 and 3
			// give a value of 2.
			while(m_IdIndex.ContainsKey(m_nFirstAvailableId))
				m_nFirstAvailableId++;
		}		
		#endregion

		#region Properties
		public Hashtable IdIndex
		{
			get 
			{
				return m_IdIndex;
			}
		}

		public Hashtable UniqueIdIndex
		{
			get 
			{
				return m_UniqueIdIndex;
			}
		}
		#endregion

		#region Fields
		internal Hashtable m_IdIndex;
		internal Hashtable m_UniqueIdIndex;
		internal int m_nFirstAvailableId;
		#endregion
	}
}
