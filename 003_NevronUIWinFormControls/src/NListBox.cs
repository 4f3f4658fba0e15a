using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NListBox
	/// <summary>
	/// A list of NListBoxItem objects with optional check boxes and images.
	/// </summary>
	public class NListBox : ListBox
	{
		#region Constructors
		/// <summary>
		/// Creates an empty list.
		/// </summary>
		public NListBox()
		{
			m_Items = new NListBoxItemCollection(this);
			m_Renderer = new NControlRenderer(this);
			m_Border = new NControlBorder(this);
			IntegralHeight = false;
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised when the check box of an item is toggled; a handler may set the state back.
		/// </summary>
		public event NListBoxItemCheckedEventHandler CheckedChanged;
		#endregion

		#region Properties
		/// <summary>
		/// Gets the items of the list.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public new NListBoxItemCollection Items
		{
			get { return m_Items; }
		}
		/// <summary>
		/// Gets or sets whether the items show check boxes.
		/// </summary>
		[DefaultValue(false)]
		public bool CheckBoxes
		{
			get { return m_bCheckBoxes; }
			set
			{
				m_bCheckBoxes = value;
				DrawMode = value || m_ImageList != null ? DrawMode.OwnerDrawFixed : DrawMode.Normal;
				Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets the images of the items.
		/// </summary>
		[DefaultValue(null)]
		public ImageList ImageList
		{
			get { return m_ImageList; }
			set
			{
				m_ImageList = value;
				DrawMode = value != null || m_bCheckBoxes ? DrawMode.OwnerDrawFixed : DrawMode.Normal;
				Invalidate();
			}
		}
		/// <summary>
		/// Gets the border of the list.
		/// </summary>
		[Browsable(false)]
		public NControlBorder Border
		{
			get { return m_Border; }
		}
		/// <summary>
		/// Gets the selected NListBoxItem, or null.
		/// </summary>
		[Browsable(false)]
		public new NListBoxItem SelectedItem
		{
			get { return base.SelectedItem as NListBoxItem; }
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Draws an item with its check box and image.
		/// </summary>
		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			if (e.Index < 0 || e.Index >= m_Items.Count)
				return;
			e.DrawBackground();
			NListBoxItem item = m_Items[e.Index];
			int x = e.Bounds.Left + 2;
			if (m_bCheckBoxes)
			{
				ControlPaint.DrawCheckBox(e.Graphics, new Rectangle(x, e.Bounds.Top + 1, 13, 13), item.Checked ? ButtonState.Checked : ButtonState.Normal);
				x += 16;
			}
			if (m_ImageList != null && item.ImageIndex >= 0 && item.ImageIndex < m_ImageList.Images.Count)
			{
				m_ImageList.Draw(e.Graphics, x, e.Bounds.Top, item.ImageIndex);
				x += m_ImageList.ImageSize.Width + 2;
			}
			TextRenderer.DrawText(e.Graphics, item.Text, Font, new Point(x, e.Bounds.Top + 1), e.ForeColor);
		}
		/// <summary>
		/// A click on a check box toggles the item.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (!m_bCheckBoxes || e.X > 18)
				return;
			int index = IndexFromPoint(e.Location);
			if (index >= 0)
				ToggleChecked(m_Items[index]);
		}
		#endregion

		#region Internal
		internal void ToggleChecked(NListBoxItem item)
		{
			item.m_bChecked = !item.m_bChecked;
			if (CheckedChanged != null)
				CheckedChanged(this, new NListBoxItemCheckEventArgs(item));
			Invalidate();
		}
		internal ListBox.ObjectCollection BaseItems
		{
			get { return base.Items; }
		}
		#endregion

		#region Fields
		internal NListBoxItemCollection m_Items;
		internal ImageList m_ImageList;
		internal NControlRenderer m_Renderer;
		internal NControlBorder m_Border;
		internal bool m_bCheckBoxes;
		#endregion
	}
	#endregion

	#region NPopupListBox
	/// <summary>
	/// The multi-select list of an NListBoxCommand drop-down: keys extend the selection as
	/// ranges of indexes.
	/// </summary>
	public class NPopupListBox : NListBox
	{
		/// <summary>
		/// Creates a multi-select list.
		/// </summary>
		public NPopupListBox()
		{
			SelectionMode = SelectionMode.MultiSimple;
		}
		/// <summary>
		/// Gets the number of items a page shows.
		/// </summary>
		internal int m_iPageSize
		{
			get { return Math.Max(1, ClientSize.Height / Math.Max(1, ItemHeight)); }
		}
		/// <summary>
		/// Selects the items from one index to another and scrolls the last into view.
		/// </summary>
		public void SelectWithUpdate(int from, int to)
		{
			BeginUpdate();
			for (int i = Math.Min(from, to); i <= Math.Max(from, to) && i < Items.Count; i++)
				SetSelected(i, true);
			EndUpdate();
			if (to >= TopIndex + m_iPageSize)
				TopIndex = Math.Max(0, to - m_iPageSize + 1);
		}
		/// <summary>
		/// Takes the items from one index to another out of the selection, so the selection
		/// ends just before the first.
		/// </summary>
		public void FillSelection(int from, int to)
		{
			BeginUpdate();
			for (int i = Math.Max(0, from); i <= to && i < Items.Count; i++)
				SetSelected(i, false);
			EndUpdate();
		}
	}
	#endregion

	#region NListBoxItem and its collection
	/// <summary>
	/// An item of an NListBox carrying an object.
	/// </summary>
	public class NListBoxItem
	{
		/// <summary>
		/// Creates an empty item.
		/// </summary>
		public NListBoxItem()
		{
			m_iImageIndex = -1;
		}
		/// <summary>
		/// Creates an item carrying the object and showing its text.
		/// </summary>
		public NListBoxItem(object obj) : this()
		{
			m_Object = obj;
			m_sText = obj is Control ? ((Control)obj).Text : (obj == null ? null : obj.ToString());
		}
		/// <summary>Gets or sets the text.</summary>
		public string Text { get { return m_sText; } set { m_sText = value; } }
		/// <summary>Gets or sets the image index.</summary>
		public int ImageIndex { get { return m_iImageIndex; } set { m_iImageIndex = value; } }
		/// <summary>Gets or sets the check state.</summary>
		public bool Checked { get { return m_bChecked; } set { m_bChecked = value; } }
		/// <summary>Gets or sets the object the item carries.</summary>
		public object Object { get { return m_Object; } set { m_Object = value; } }
		/// <summary>Returns the text.</summary>
		public override string ToString() { return m_sText == null ? (m_Object == null ? string.Empty : m_Object.ToString()) : m_sText; }
		internal string m_sText;
		internal int m_iImageIndex;
		internal bool m_bChecked;
		internal object m_Object;
	}
	/// <summary>
	/// The items of an NListBox; changes show in the list at once.
	/// </summary>
	public class NListBoxItemCollection : CollectionBase
	{
		/// <summary>
		/// Creates the items of the list.
		/// </summary>
		public NListBoxItemCollection(NListBox owner)
		{
			m_Owner = owner;
		}
		/// <summary>Adds an item.</summary>
		public int Add(NListBoxItem item) { return List.Add(item); }
		/// <summary>Adds an item showing the text.</summary>
		public int Add(string text) { return Add(new NListBoxItem(text)); }
		/// <summary>Adds the items in order.</summary>
		public void AddRange(NListBoxItem[] items)
		{
			foreach (NListBoxItem item in items)
				Add(item);
		}
		/// <summary>Removes an item.</summary>
		public void Remove(NListBoxItem item) { List.Remove(item); }
		/// <summary>Gets the item at the index.</summary>
		public NListBoxItem this[int index] { get { return (NListBoxItem)List[index]; } }
		/// <summary>Only NListBoxItem objects are accepted.</summary>
		protected override void OnValidate(object value)
		{
			if (!(value is NListBoxItem))
				throw new ArgumentException("Only NListBoxItem objects can be added to a NListBoxItemCollection.");
		}
		/// <summary>Shows the item in the list.</summary>
		protected override void OnInsertComplete(int index, object value)
		{
			if (m_Owner.Sorted)
				m_Owner.BaseItems.Add(value);
			else
				m_Owner.BaseItems.Insert(index, value);
		}
		/// <summary>Takes the item out of the list.</summary>
		protected override void OnRemoveComplete(int index, object value)
		{
			m_Owner.BaseItems.Remove(value);
		}
		/// <summary>Empties the list.</summary>
		protected override void OnClearComplete()
		{
			m_Owner.BaseItems.Clear();
		}
		internal NListBox m_Owner;
	}
	/// <summary>
	/// Data of the CheckedChanged event of an NListBox.
	/// </summary>
	public class NListBoxItemCheckEventArgs : EventArgs
	{
		/// <summary>Creates the data for the item.</summary>
		public NListBoxItemCheckEventArgs(NListBoxItem item) { m_Item = item; }
		/// <summary>Gets the item.</summary>
		public NListBoxItem Item { get { return m_Item; } }
		/// <summary>Gets or sets the item's check state.</summary>
		public bool Checked { get { return m_Item.m_bChecked; } set { m_Item.m_bChecked = value; } }
		internal NListBoxItem m_Item;
	}
	/// <summary>
	/// Handles the CheckedChanged event of an NListBox.
	/// </summary>
	public delegate void NListBoxItemCheckedEventHandler(object sender, NListBoxItemCheckEventArgs e);
	/// <summary>
	/// The settings of a drop-down list.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NListBoxProperties
	{
		/// <summary>Gets or sets the maximum height of the drop-down.</summary>
		[DefaultValue(150)]
		public int MaxDropDownHeight { get { return m_iMaxDropDownHeight; } set { m_iMaxDropDownHeight = value; } }
		/// <summary>Gets or sets whether the items are sorted.</summary>
		[DefaultValue(false)]
		public bool Sorted { get { return m_bSorted; } set { m_bSorted = value; } }
		internal int m_iMaxDropDownHeight = 150;
		internal bool m_bSorted;
	}
	#endregion

	#region NComboBox
	/// <summary>
	/// A combo box whose items are NListBoxItem objects kept in an NListBox; editable or a
	/// drop-down list.
	/// </summary>
	public class NComboBox : Control
	{
		#region Constructors
		/// <summary>
		/// Creates an empty drop-down list combo.
		/// </summary>
		public NComboBox()
		{
			m_List = new NListBox();
			m_ListProperties = new NListBoxProperties();
			m_Combo = new ComboBox();
			m_Combo.Dock = DockStyle.Fill;
			m_Combo.DropDownStyle = ComboBoxStyle.DropDownList;
			m_Combo.DropDown += new EventHandler(OnDropDown);
			m_Combo.SelectedIndexChanged += new EventHandler(OnComboSelected);
			m_Combo.TextChanged += new EventHandler(OnComboText);
			Controls.Add(m_Combo);
			Size = new Size(120, 21);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets whether the combo has an edit portion.
		/// </summary>
		[DefaultValue(false)]
		public bool Editable
		{
			get { return m_bEditable; }
			set
			{
				m_bEditable = value;
				m_Combo.DropDownStyle = value ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
			}
		}
		/// <summary>
		/// Gets or sets the settings of the drop-down list.
		/// </summary>
		public NListBoxProperties ListProperties
		{
			get { return m_ListProperties; }
			set
			{
				m_ListProperties = value;
				m_List.Sorted = value.m_bSorted;
			}
		}
		/// <summary>
		/// Gets the items of the combo.
		/// </summary>
		public NListBoxItemCollection Items
		{
			get { return m_List.Items; }
		}
		/// <summary>
		/// Gets or sets the selected index.
		/// </summary>
		public int SelectedIndex
		{
			get { return m_Combo.SelectedIndex; }
			set
			{
				Fill();
				m_Combo.SelectedIndex = value;
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Copies the items and settings of another combo.
		/// </summary>
		public void InitFromCombo(NComboBox combo)
		{
			m_List.Items.Clear();
			foreach (NListBoxItem item in combo.m_List.Items)
				m_List.Items.Add(item);
			m_List.m_ImageList = combo.m_List.m_ImageList;
			ListProperties = combo.m_ListProperties;
			Editable = combo.m_bEditable;
			m_bControlBroders = combo.m_bControlBroders;
			Fill();
			Text = combo.Text;
		}
		/// <summary>
		/// Gives the combo the keyboard focus, its text selected when asked to.
		/// </summary>
		public void EnterLoop()
		{
			m_Combo.Focus();
			if (m_bFocusTextOnActivate && m_bEditable)
				m_Combo.SelectAll();
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Keeps the inner combo's text.
		/// </summary>
		public override string Text
		{
			get { return m_Combo.Text; }
			set
			{
				Fill();
				m_Combo.Text = value;
			}
		}
		#endregion

		#region Implementation
		private void Fill()
		{
			if (m_Combo.Items.Count == m_List.Items.Count)
				return;
			m_Combo.BeginUpdate();
			m_Combo.Items.Clear();
			foreach (NListBoxItem item in m_List.Items)
				m_Combo.Items.Add(item);
			m_Combo.EndUpdate();
		}
		private void OnDropDown(object sender, EventArgs e)
		{
			Fill();
			m_Combo.DropDownHeight = Math.Max(20, m_ListProperties.m_iMaxDropDownHeight);
		}
		private void OnComboSelected(object sender, EventArgs e)
		{
			OnSelectedIndexChanged(EventArgs.Empty);
		}
		private void OnComboText(object sender, EventArgs e)
		{
			OnTextChanged(EventArgs.Empty);
		}
		/// <summary>
		/// Raises SelectedIndexChanged.
		/// </summary>
		protected virtual void OnSelectedIndexChanged(EventArgs e)
		{
			if (SelectedIndexChanged != null)
				SelectedIndexChanged(this, e);
		}
		/// <summary>
		/// Raised when the selection changes.
		/// </summary>
		public event EventHandler SelectedIndexChanged;
		#endregion

		#region Fields
		internal NListBox m_List;
		internal ComboBox m_Combo;
		internal NListBoxProperties m_ListProperties;
		internal bool m_bEditable;
		internal bool m_bControlBroders;
		internal bool m_bFocusTextOnActivate;
		#endregion
	}
	#endregion
}
