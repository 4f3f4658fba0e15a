using System;
using System.Collections;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	// ------------------------------------------------------------------------------------------
	/// <summary>
	/// Represents a collection of NTab objects.
	/// </summary>
	public class NTabCollection : NCollectionBase
	{
		// ------------------------------------------------------------------------------------------
		#region Members
		[NonSerialized]
		internal NTabStrip				m_Strip;
		#endregion

		// ---------------------------------------------------------------
		#region Construction
		public NTabCollection(NTabStrip strip)
		{
			m_Strip = strip;
		}
		#endregion
		// ------------------------------------------------------------------------------------------
		#region Methods
		/// <summary>
		/// Adds a new tab to the tab strip
		/// </summary>
		/// <param name="tab">Tab object</param>
		/// <returns>The index of the newly added tab</returns>
		public int Add(NTab tab)
		{
			int index = List.Add(tab);
			return index;
		}
		/// <summary>
		/// Adds a set of tabs to the strip
		/// </summary>
		/// <param name="tabs">Range of Tabs</param>
		public void AddRange(NTab[] tabs)
		{
			int count = tabs.Length;
			// Suspended so each Add does not rebuild the strip; Init runs once after the whole
			// range.
			Suspend();

			for (int i = 0; i < count; i ++)
				Add(tabs[i]);

			Resume(false);
			
			if (m_Strip != null)
				m_Strip.Init();
		}
		/// <summary>
		/// Removes a specific tab from the tab strip
		/// </summary>
		/// <param name="tab">Tab object</param>
		public void Remove(NTab tab)
		{
			List.Remove(tab);
		}
		/// <summary>
		/// Inserts a new tab in the tab strip
		/// </summary>
		/// <param name="index">Tab index before which to insert</param>
		/// <param name="tab">Tab object</param>
		public void Insert(int index, NTab tab)
		{
			List.Insert(index, tab);
		}
		#endregion

		// ------------------------------------------------------------------------------------------
		#region Public Properties
		/// <summary>
		/// Gets or Sets an item in the collection
		/// </summary>
		public NTab this[int index]
		{
			get
			{
				return (NTab)List[index];
			}
			set
			{
				List[index] = value;
			}
		}
		/// <summary>
		/// Gets the tab that the mouse is currently over or null if the mouse is not over any of the tabs
		/// </summary>
		public NTab HoveredTab
		{
			get
			{
				for (int i = 0, count = Count; i < count; i ++)
				{
					NTab tab = this[i];
					if (tab.m_bHovered) return tab;
				}
				return null;
			}
		}
		#endregion

		// ------------------------------------------------------------------------------------------
		#region Methods
		/// <summary>
		/// Gets the index of a specific tab
		/// </summary>
		/// <param name="tab">Tab whose index you want to get</param>
		/// <returns>The index of the specified tab or -1 if the tab if no in the collection</returns>
		public int IndexOf(NTab tab)
		{
			return List.IndexOf(tab);
		}
		/// <summary>
		/// Moves an existing tab to index; a tab not in the list is ignored. The index is taken
		/// after the removal.
		/// </summary>
		internal void SetIndex(NTab tab, int index)
		{
			if (tab == null) return;
			int tabIndex = IndexOf(tab);
			if (tabIndex == -1) return;
			// Suspended so the remove and insert do not each rebuild the strip.
			NTab selTab = m_Strip != null ? m_Strip.m_SelectedTab : null;
			Suspend();
			Remove(tab);
			List.Insert(index, tab);
			if (selTab != null)
				m_Strip.m_SelectedTab = selTab;
			Resume(true);
		}
		/// <summary>
		/// Marks a specific tab as hovered and clears the hovered state of the previously hovered tab
		/// </summary>
		/// <param name="tab">The tab that the mouse is currently over</param>
		internal void SetHovered(NTab tab)
		{
			// Only one tab is hovered at a time. The selected tab is not redrawn, since hover does
			// not change its look.
			ClearHovered();

			tab.m_bHovered = true;

			if (tab.m_bSelected) return;

			Rectangle r = tab.m_Bounds;
			// Grown by a pixel so the outline edges are redrawn too.
			r.Inflate(1,1);
			m_Strip.Invalidate(r);
		}
		/// <summary>
		/// Clears the hovered state of the tab
		/// </summary>
		internal void ClearHovered()
		{
			NTab tab;
			Rectangle r;

			for (int i = 0; i < Count; i ++)
			{
				tab = this[i];
				
				if (tab.m_bHovered)
				{
					tab.m_bHovered = false;
					
					r = tab.m_Bounds;
					r.Inflate(1,1);
					m_Strip.Invalidate(r);
				}
			}
		}
		/// <summary>
		/// Retrieves a tab of the collection by its point in the client coordinate system of the tab strip
		/// </summary>
		/// <param name="pt">A point in the client coordinate system of the tab strip</param>
		/// <returns>The NTab object at the specified point or null if no tab is found</returns>
		public NTab TabFromPoint(Point pt)
		{
			//try to hit test the selected tab
			NTab selTab = m_Strip.m_SelectedTab;
			// The selected tab is tested first against its path bounds, which include the
			// selection offset, because it overlaps its neighbours.
			if (selTab != null)
			{
				Rectangle r = Rectangle.Round (selTab.m_Path.GetBounds());
				if (r.Contains(pt)) return selTab;
			}

			foreach (NTab tab in this)
			{
				if (tab != m_Strip.m_SelectedTab && tab.m_Bounds.Contains(pt))
					return tab;
			}
			return null;
		}
		/// <summary>
		/// Gets the tab that has the capture
		/// </summary>
		/// <returns></returns>
		public NTab GetCapture()
		{
			int count = Count;

			for (int i = 0; i < count; i++)
			{
				NTab tab = this[i];
				if (tab.m_lMouseDown) 
					return tab;
			}
			return null;
		}
		/// <summary>
		/// Clears the tab capture
		/// </summary>
		public void ClearCapture()
		{
			NTab tab = GetCapture();
			if (tab != null)
				tab.m_lMouseDown = false;
		}
		/// <summary>
		/// Returns a copy in ascending width, from the expanded root rects or the plain bounds; the
		/// collection order is not changed.
		/// </summary>
		internal NTab[] SortByWidth(bool bUseExpandedRect)
		{
			int count = Count;
		
			NTab[] tabs = new NTab[count];
			InnerList.CopyTo(tabs);
			
			int[] widths = new int[count];
			
			for (int i = 0; i < count; i ++)
			{
				Rectangle r = bUseExpandedRect ? this[i].m_RootRect : this[i].m_Bounds;
				widths[i] = r.Width;
			}

			Array.Sort(widths, tabs);
			
			return tabs;
		}
		internal ArrayList GetMaximizedTabs(int width, int offset)
		{
			int count = Count; 
			
			// Returns null, not an empty list, when there are no tabs.
			if (count == 0) return null;

			ArrayList al = new ArrayList();

			for (int i = 0; i < count; i++)
			{
				Rectangle r = this[i].m_Bounds;
				r.Inflate(offset,0);
				// Lists tabs whose bounds, widened by offset on each side, reach at least the
				// given width.
				if (r.Width >= width)
					al.Add(this[i]);
			}

			return al;
		}
		#endregion
		#region NCollectionBase overrides
		public override void Resume(bool update)
		{
			base.Resume (update);
			// The strip is rebuilt only when the last nested suspend ends and an update is asked
			// for.
			if (m_Reserve > 0 || !update) return;

			if (m_Strip != null)
				m_Strip.Init();
		}
		public override void DisposeChildren() 
		{
			// The strip is suspended so disposing each tab does not cause a rebuild each time.
			if (m_Strip != null) m_Strip.Suspend();
			base.DisposeChildren();
			if (m_Strip != null) m_Strip.Resume(false);
		}
		protected override void OnInsertComplete(int index, object value)
		{
			base.OnInsertComplete (index, value);
			NTab tab = value as NTab;
			// A null caption becomes a one-based name from the insert position, such as "NTab 3"
			// at index 2.
			if (tab.m_sText == null)
			{
				tab.m_sText = "NTab " + (index + 1).ToString();
			}
			if (m_Reserve > 0) return;

			m_Strip.Init();
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			base.OnRemoveComplete (index, value);
			NTab tab = (NTab)value;
			// A removed selected tab clears the selection so the strip keeps no reference to it.
			if (m_Strip.m_SelectedTab == tab)
				m_Strip.m_SelectedTab = null;
			if (m_Reserve > 0) return;
			// An empty strip only repaints; otherwise the layout is rebuilt, but only once the
			// strip has a parent.
			if (Count == 0)
				m_Strip.Refresh();
			else if (m_Strip.Parent != null)
				m_Strip.Init();
		}
		protected override void OnClearComplete()
		{
			base.OnClearComplete();
			if (m_Strip != null)
				m_Strip.m_SelectedTab = null;
		}
		protected override void PerformDispose()
		{
			DisposeChildren();
		}
		#endregion
	}
}
