namespace Nevron.UI.WinForm.Controls;
using System.Windows.Forms;

/// <summary>
/// A specialized collection that stores <strong>NTabPage</strong>.
/// </summary>
public class NTabPageCollection : NCollectionBase
{
    #region Fields
    /// <summary>
    /// May be null; every use below that adds or removes child controls checks it first, but
    /// FindTab does not.
    /// </summary>
    internal NTabControl m_TabControl;
    #endregion

    #region Constructors
    /// <summary>
    /// The constructor takes the parent <strong>TabControl</strong> as an argument.
    /// The parent parameter can be null! 
    /// </summary>
    /// <param name="tabControl">Instance of the parent TabControl</param>
    public NTabPageCollection(NTabControl tabControl)
    {
        this.m_TabControl = tabControl;
    }
    #endregion

    #region Methods
    /// <summary>
    /// Adds an TabPage to the collection.
    /// </summary>
    /// <param name="page">TabPage to add.</param>
    /// <returns>The zero-based index of the added object.</returns>
    public int Add(NTabPage page)
    {
        // Duplicates are rejected, so a page appears at most once; -1 signals that nothing was
        // added.
        if (this.Contains(page))
            return -1;
        return base.List.Add(page);
    }

    /// <summary>
    /// Adds an array of <strong>TabPage</strong> to the end of the collection.
    /// </summary>
    /// <param name="pages">Array of TabPages to be added to the collection.</param>
    public void AddRange(NTabPage[] pages)
    {
        foreach (NTabPage page in pages)
            this.Add(page);
    }

    /// <summary>
    /// Removes a TabPage from the collection.
    /// </summary>
    /// <param name="page">The TabPage that should be removed from the collection.</param>
    public void Remove(NTabPage page)
    {
        // Removing a page that is absent is a silent no-op rather than an exception.
        if (!this.Contains(page))
            return;
        base.List.Remove(page);
    }

    /// <summary>
    /// Inserts a TabPage in the specified position of the collection.
    /// </summary>
    /// <param name="index">Index specifing the position of the TabPage.</param>
    /// <param name="page">TabPage that should be inserted.</param>
    public void Insert(int index, NTabPage page)
    {
        // An already-contained page is not moved; use SwapPage or MoveToEnd to reorder.
        if (this.Contains(page))
            return;
        base.List.Insert(index, page);
    }
    #endregion

    #region Properties
    /// <summary>
    /// Gets a NTabPage at the specified index.
    /// </summary>
    public NTabPage this[int index] { get { return base.List[index] as NTabPage; } }
    #endregion

    #region Methods - Public
    /// <summary>
    /// Performs a search for the TabPage in the collection and returns a bool value.
    /// </summary>
    /// <param name="page">TabPage, which you are trying to find in the collection.</param>
    /// <returns>TRUE if the TabPage was found, FALSE if wasn't found.</returns>
    public bool Contains(NTabPage page)
    {
        return base.List.Contains(page);
    }

    /// <summary>
    /// Performs a search for the TabPage in the collection and returns its index.
    /// </summary>
    /// <param name="page">TabPage, which you are trying to find in the collection.</param>
    /// <returns>The zero-based index if the TabPage was found, -1 if wasn't found.</returns>
    public int IndexOf(NTabPage page)
    {
        return base.List.IndexOf(page);
    }
    #endregion

    #region Methods - Internal
    /// <summary>
    /// Requires a non-null tab control; returns null when no strip tab refers to the page.
    /// </summary>
    internal NTab FindTab(NTabPage page)
    {
        var tabs = this.m_TabControl.m_TabBar.m_TabStrip.m_Tabs;
        int count = tabs.Count;
        for (int i = 0; i < count; i++)
        {
            NTab tab = tabs[i];
            NTabPage tabPage = (NTabPage)tab.m_Param;
            if (tabPage == page)
                return tab;
        }
        return null;
    }
    /// <summary>
    /// Returns the page only when the tab's page is a member of this collection, otherwise null.
    /// </summary>
    internal NTabPage FindPage(NTab tab)
    {
        NTabPage tabPage = tab.m_Param as NTabPage;
        int count = this.Count;
        for (int i = 0; i < count; i++)
        {
            NTabPage page = this[i];
            if (tabPage == page)
                return page;
        }
        return null;
    }
    /// <summary>
    /// Passing null hides every page.
    /// </summary>
    internal void HideAll(NTabPage exceptPage)
    {
        int _count = this.Count;
        for (int i = 0; i < _count; i++)
        {
            NTabPage page = (NTabPage)this.List[i];
            if (page != exceptPage)
                page.Visible = false;
        }
    }
    /// <summary>
    /// Out-of-range index or an unknown page leaves the list unchanged. Swapping with its own index
    /// writes the same page twice, which is harmless. Both writes go through List, so the set hooks
    /// of the base class run.
    /// </summary>
    internal void SwapPage(NTabPage page, int index)
    {
        if (index < 0 || index > this.Count - 1)
            return;
        int sourceIndex = this.List.IndexOf(page);
        if (sourceIndex == -1)
            return;
        NTabPage sourcePage = (NTabPage)this.List[index];
        this.List[index] = page;
        this.List[sourceIndex] = sourcePage;
    }
    /// <summary>
    /// Goes through InnerList, so OnRemoveComplete does not run: the page keeps its collection link
    /// and stays among the tab control's child controls.
    /// </summary>
    internal void RemoveInner(NTabPage page)
    {
        this.InnerList.Remove(page);
    }
    /// <summary>
    /// InnerList bypasses the insert and remove hooks, so child controls and the page's collection
    /// link are not touched.
    /// </summary>
    internal void MoveToEnd(NTabPage page)
    {
        if (this.InnerList.Contains(page))
            this.InnerList.Remove(page);
        this.InnerList.Add(page);
    }
    #endregion

    #region Collection
    protected override void OnInsertComplete(int index, object value)
    {
        base.OnInsertComplete(index, value);

        // Sets the back link before the control check, so even pages already in Controls point at
        // this collection.
        NTabPage tabPage = value as NTabPage;
        tabPage.m_Collection = this;
        if (this.m_TabControl == null || this.m_TabControl.Controls.Contains(tabPage))
            return;

        this.m_TabControl.Controls.Add(tabPage);
        // Child index is offset by one, so page i sits at z-order i + 1, presumably behind a
        // control at index 0; e.g. the third page (index 2) goes to child index 3.
        this.m_TabControl.Controls.SetChildIndex(tabPage, index + 1);
    }
    protected override void OnRemoveComplete(int index, object value)
    {
        NTabPage tabPage = value as NTabPage;
        // Cleared even when there is no tab control, mirroring OnInsertComplete.
        tabPage.m_Collection = null;
        if (this.m_TabControl != null && this.m_TabControl.Controls.Contains(tabPage))
            this.m_TabControl.Controls.Remove(tabPage);

        base.OnRemoveComplete(index, value);
    }

    protected override void OnClear()
    {
        base.OnClear();

        if (m_TabControl == null)
            return;

        // Walks backwards because RemoveAt shifts later indices; non-page children are kept.
        for (int i = m_TabControl.Controls.Count - 1; i >= 0; i--)
        {
            Control ctl = m_TabControl.Controls[i];
            if(ctl is NTabPage)
            {
                m_TabControl.Controls.RemoveAt(i);
            }
        }
    }
    #endregion
}
