/*
 * Implements a Windows Forms tab strip that lays out, paints, selects, scrolls and reorders a
 * collection of NTab objects. An NTabLayout measures and positions the tabs, a TabStripButtonPanel
 * holds the scroll, close and drop-down buttons, and an NTabStripRenderer with its NPalette draws
 * everything. Init is the central refresh path: it recomputes the first-tab offset, copies
 * settings into the layout, measures, shrinks, lays out, resizes the strip, picks a default
 * selection and asks a hosting NTabStripHost to relayout. Scrolling is held in m_iFirstTabStart,
 * which the scrolling members clamp to zero or less, and each change is followed by
 * OnFirstTabStartChanged. A suspend counter defers Init and button layout until the outermost
 * Resume.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[Designer(typeof(NTabStripDesigner))]	
	[ToolboxBitmap(typeof(NTabStrip), "Resources.ToolboxBitmaps.NTabStrip.bmp")]
	[LicenseProvider(typeof(NTabStripLicenseProvider))]
	public partial class NTabStrip : Control, INRendererProvider, INPaletteProvider, INSuspendable
	{
      #region Construction

      /// <summary>
      /// Creates a tabstrip hosted by the specified control.
      /// </summary>
      /// <param name="ctrl"></param>
      public NTabStrip(NTabStripHost ctrl)
         : this()
      {
         // The chained parameterless constructor runs first. Setting Parent then raises
         // OnParentChanged, which recomputes the background color from the new parent.
         Parent = ctrl;
      }
      #endregion

      #region INRenderProvider Members

      /// <summary>
		/// Gets or sets the NUIRenderer used to render the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual NUIRenderer Renderer
		{
         get
         {
            return m_Renderer;
         }
			set
			{
            // The "is" test is false for null, so a null renderer is rejected here along with
            // renderers of any other type.
            if (!(value is NTabStripRenderer))
            {
               throw(new ArgumentException("You should assign a valid NTabStripRenderer to a NTabStrip"));
            }
            // When a renderer is replaced, its colors and inheritance mode are copied into the
            // incoming renderer's palette, so the strip keeps its look. Note that this modifies
            // the palette of the object being assigned.
            if (m_Renderer != null)
            {
               value.m_Palette.Copy(m_Renderer.m_Palette);
               value.m_Palette.PaletteInheritance = m_Renderer.m_Palette.PaletteInheritance;
            }
            m_Renderer = value as NTabStripRenderer;
            // The back-link lets the renderer reach the strip it draws.
            m_Renderer.m_Parent = this;
            Refresh();
         }
      }

      #endregion
	
      #region INPaletteProvider Members

      /// <summary>
      /// Gets or sets a value which Palette value will be applied on a higher level Palette change.
      /// </summary>
      [Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
      [Category("Nevron.PaletteProvider")]
      [DefaultValue(PaletteInheritance.All)]
      public virtual PaletteInheritance PaletteInheritance
      {
         // Reads and writes straight through to the renderer's palette, so a renderer must already
         // be assigned.
         get { return m_Renderer.m_Palette.PaletteInheritance; }
         set { m_Renderer.m_Palette.PaletteInheritance = value; }
      }
      /// <summary>
		/// Gets or sets the NPalette used to render the control.
		/// </summary>
      [Description("Gets or sets the NPalette used to render the control.")]
      [Category("Nevron.PaletteProvider")]
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
      public virtual NPalette Palette
		{
			get
			{
				// Without a renderer there is no palette to return, and the setter below silently
				// ignores the assignment.
				if (Renderer == null)
				{
					return null;
				}

				return Renderer.m_Palette;
			}
			set
			{
				if (m_Renderer == null)
				{
					return;
				}

				if (value == null)
				{
					throw(new ArgumentException("You may not assign a null as a Palette!"));
				}

				// The incoming palette takes over the current inheritance mode and is stored by
				// reference, not copied, so later edits to that object affect this strip.
				value.PaletteInheritance = m_Renderer.m_Palette.PaletteInheritance;
				m_Renderer.m_Palette = value;
				Refresh();
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			// Follows the designer ShouldSerialize convention: the palette is written only when it
			// exists and reports changes of its own.
			if (Palette == null)
			{
				return false;
			}
					
			return Palette.ShouldSerialize();
		}
		/// <summary>
		/// Applies palette to the renderer.
		/// </summary>
		/// <param name="palette"></param>
		public virtual void ApplyPalette(NPalette palette)
		{
			// Unlike the Palette setter, this copies colors into the existing palette object. A
			// null palette or a missing renderer skips the copy, but the strip is still recolored,
			// re-initialized and invalidated with its children.
			if (palette != null && m_Renderer != null)
			{
				m_Renderer.m_Palette.Copy(palette);
			}
			UpdateBackColor();
			Init();
			Invalidate(true);
		}

      #endregion
      #region INSuspendable Members

      public void Resume(bool update)
      {
         m_nSuspendCount--;
         // The clamp keeps extra Resume calls from driving the counter negative, which would make
         // IsSuspended wrong after a later Suspend.
         m_nSuspendCount = Math.Max(0, m_nSuspendCount);
         // Only the outermost Resume with update true rebuilds. Example: Suspend twice,
         // Resume(true) leaves the count at 1 and returns; a second Resume(true) reaches 0 and
         // runs Init, button layout and RemoveEmptySpace.
         if (m_nSuspendCount > 0 || !update)
         {
            return;
         }

         Init();
         m_Buttons.UpdateLayout();
         RemoveEmptySpace();
      }
      [Browsable(false)]
      public bool IsSuspended
      {
         get { return m_nSuspendCount > 0; }
      }
      public void Suspend()
      {
         m_nSuspendCount++;
      }
      #endregion

      /// <summary>
		/// Dispose
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Each tab and the renderer are disposed only on explicit disposal, and the
				// selection is cleared so no disposed tab stays referenced.
				foreach(NTab tab in m_Tabs)
				{
					tab.Dispose();
				}
				m_Tabs.Clear();
				m_SelectedTab = null;
				
				if (m_Renderer != null)
				{
					m_Renderer.Dispose();
				}
			}

			base.Dispose (disposing);
		}
		/// <summary>
		/// Gets the default size
		/// </summary>
		protected override Size DefaultSize 
		{
			get 
			{
				Size size = Size.Empty;

            // Horizontal strips default to 80x26 and vertical strips to 26x80. An alignment not
            // listed here yields Size.Empty.
            switch (m_TabAlign)
            {
               case TabAlign.Top:
               case TabAlign.Bottom:
                  size = new Size(80, 26);
                  break;
               case TabAlign.Left:
               case TabAlign.Right:
                  size = new Size(26, 80);
                  break;
            }
            return size;
			}
		}
			   
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged (e);

			UpdateBackColor();
		}
		protected override bool ProcessDialogKey(Keys keyData)
		{
			// Arrow-key navigation works only while the strip has focus and holds at least one
			// tab. Other keys go to the base handler.
			if (!Focused || m_Tabs.Count == 0)
			{
				return base.ProcessDialogKey (keyData);
			}

			NTab curTab = m_SelectedTab as NTab;

			int index = m_Tabs.IndexOf(curTab);

			Keys key = keyData;

			switch(key)
			{
				case Keys.Left:
					// Selection wraps around. Example: with 3 tabs, Left on index 0 selects index
					// 2, and Right on index 2 selects index 0.
					if (index == 0)
					{
						index = m_Tabs.Count - 1;
					}
					else
					{
						index--;
					}

					SetSelected(m_Tabs[index]);

					return true;
				case Keys.Right:
					if (index == m_Tabs.Count - 1)
					{
						index = 0;
					}
					else
					{
						index++;
					}

					SetSelected(m_Tabs[index]);

					return true;
				default:
					return base.ProcessDialogKey (keyData);
			}
		}
		protected override bool ProcessMnemonic(char charCode)
		{
				
			// The first tab whose text carries a matching mnemonic is selected, and the key counts
			// as handled.
			foreach(NTab tab in m_Tabs)
			{
				if (Control.IsMnemonic(charCode, tab.m_sText))
				{
					SetSelected(tab);
					return true;
				}
			}
			return base.ProcessMnemonic (charCode);
		}
		/// <summary>
		/// Called by the framework when the system colors change
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data</param>
		protected override void OnSystemColorsChanged(EventArgs e)
		{
			base.OnSystemColorsChanged (e);
			UpdateBackColor();
		}
		protected override void OnResize(System.EventArgs e)
		{
			base.OnResize (e);
			
			// While suspended the button layout is skipped; Resume redoes it once the counter
			// reaches zero.
			if (m_nSuspendCount > 0)
			{
				return;
			}

         m_Buttons.UpdateLayout();
		}
		/// <summary>
		/// Called by the framework when the font changes.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data</param>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);
			Init();
		}
		protected override void OnParentFontChanged(EventArgs e)
		{
			base.OnParentFontChanged (e);
			Init();
		}
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus (e);
			
			// A repaint on focus change is needed only when the focus rectangle is drawn.
			if (m_bShowFocusRect)
			{
				Refresh();
			}
		}
		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus (e);
			
			if (m_bShowFocusRect)
			{
				Refresh();
			}
		}
		/// <summary>
		/// Called by the framework when the boundaries change and the control is resized.
		/// </summary>
		/// <param name="x">An Int32 that contains new left boundary value.</param>
		/// <param name="y">An Int32 that contains new top highh value.</param>
		/// <param name="width">An Int32 that contains new width value.</param>
		/// <param name="height">An Int32 that contains new height value.</param>
		/// <param name="specified">A bit mask that species which parameters have been chanhged.</param>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// FitSize overrides the requested thickness (height for horizontal strips, width for
			// vertical ones) so the strip always matches the tabs plus padding.
			FitSize(ref width, ref height);
			
			// When the strip is scrolled and grows along its length, shouldAdjustOffset pulls the
			// tabs back toward the start. The layout must run again before the new bounds take
			// effect.
			if (m_iFirstTabStart < 0 && shouldAdjustOffset(width, height))
			{
            m_Layout.Layout();
			}

			base.SetBoundsCore (x, y, width, height, specified);

			// With a fit mode other than None the tabs are resized to the new strip size. With
			// None, or with no tabs, scrolling handles the overflow instead.
			if (m_TabFitMode == TabFitMode.None || m_Tabs.Count == 0)
			{
				return;
			}

			Size newTabsSize = base.Size;
         m_Layout.OnResize(new NResizeInfo(newTabsSize, newTabsSize));
		}
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			// Marks the press so the first OnMouseMove that follows is swallowed and cannot start
			// a reorder straight away.
			m_bMouseDownPending = true;
			// Middle clicks and button-less events neither focus the strip nor select a tab.
			if (e.Button == MouseButtons.Middle
				|| e.Button == MouseButtons.None)
			{
				return;
			}

			if (m_bSelectable && !Focused)
			{
				this.Focus();
			}

			// Capture is cleared before the hit test, so only the tab pressed now is marked
			// through m_lMouseDown.
			m_Tabs.ClearCapture();
			Point pt = new Point (e.X, e.Y);
			NTab tab = m_Tabs.TabFromPoint (pt);
			
			if (tab == null || !tab.Visible)
			{
				return;
			}
			
			tab.m_lMouseDown = true;
			this.SetSelected(tab);
		}
		protected override void OnMouseUp(MouseEventArgs e)
		{
			this.Cursor = Cursors.Default;
			
			base.OnMouseUp (e);
		}
		protected override void OnMouseMove(MouseEventArgs e)
		{
			// The first move after a press only consumes the pending flag.
			if (m_bMouseDownPending)
			{
				m_bMouseDownPending = false;
				return;
			}

			base.OnMouseMove(e);

			// While a button is held hover tracking is skipped. Only a left-button drag tries to
			// swap tabs.
			if (e.Button != MouseButtons.None)
			{
				if (e.Button == MouseButtons.Left)
				{
					ReorderTabs();
				}

				return;
			}

			// In design mode areTabsLargerThanControl returns true, so hover feedback is not shown
			// in the designer.
			if (areTabsLargerThanControl()
				|| e.Button != MouseButtons.None)
			{
				return;
			}

			Point pt = new Point (e.X, e.Y);
			NTab tab = m_Tabs.TabFromPoint (pt);
			// Moving over empty space or over a hidden tab clears the hover state.
			if (tab == null || !tab.Visible)
			{
				m_Tabs.ClearHovered();
				return;
			}
			
			SetHovered (tab);
		}
		protected override void OnMouseLeave(EventArgs e)
		{
			// Hover state is cleared on leave only while hot tracking is on.
			if (m_bHotTrack)
			{
				m_Tabs.ClearHovered();
			}

			base.OnMouseLeave (e);
		}
		/// <summary>
		/// Called by the framework when some part of the control requires redrawing
		/// </summary>
		/// <param name="e">A PaintEventArgs that contains the event data</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			// Without a tab strip renderer nothing is painted at all.
			NTabStripRenderer tabStripRenderer = Renderer as NTabStripRenderer;
			if (tabStripRenderer == null)
			{
				return;
			}
			Graphics g = e.Graphics;
			Rectangle clipRect = e.ClipRectangle;
			
			//paint all non-selected tabs first
			for (int i = 0; i < m_Tabs.Count; i++)
			{
				NTab tab = m_Tabs[i];
			
				Rectangle r = tab.m_Bounds;
				// The bounds are grown by one pixel so tabs whose edge pixels touch the clip
				// region are still repainted.
				r.Inflate(1, 1);
			
				if (!r.IntersectsWith(clipRect) || tab.m_bSelected)
				{
					continue;			
				}
			
				// An animating tab paints itself; all other tabs are drawn by the renderer.
				if (tab.IsAnimating)
				{
					tab.OnPaint(g);
				}
				else
				{
					tabStripRenderer.DrawTab(tab, g);
				}
			}
			
			Rectangle clientRect = ClientRectangle;
			// The border is drawn after the unselected tabs and before the selected one, so the
			// selected tab is painted over the border.
			if (m_bShowBorder)
			{
				DrawBorder(g, tabStripRenderer, clientRect);
			}
			
			if (m_SelectedTab == null)
			{
				return;
			}

			if (m_SelectedTab.IsAnimating)
			{
				m_SelectedTab.OnPaint(g);
			}
			else
			{
				tabStripRenderer.DrawTab(m_SelectedTab, g);
			}
		}
		/// <summary>
		/// The windows procedure.
		/// </summary>
		/// <param name="m">A Message that contains the message information</param>
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			switch(m.Msg)
			{
				// For message 0x18 a WParam of 1 marks the strip as loaded and runs OnLoad; any
				// other value clears the loaded flag.
				case 0x18:
					if (((IntPtr)m.WParam).ToInt32() == 1)
					{
						m_bLoaded = true;
						OnLoad();
					}
					else
					{
						m_bLoaded = false;
					}
					break;
				case 0x21:
					// For message 0x21 the result is set to 1 when the strip is selectable and to
					// 3 otherwise. The base handler still runs afterwards.
					m.Result = (IntPtr)(m_bSelectable ?1:3);
					break;
			}
			
			base.WndProc (ref m);
		}
		/// <summary>
		/// Creates a NTabStrip renderer.
		/// </summary>
		/// <returns>NTabStripRenderer</returns>
		protected virtual NTabStripRenderer CreateRendererCore()
		{	
			// Derived strips override this to supply their own renderer subclass.
			return new NTabStripRenderer();
		}
		/// <summary>
		/// Calculates the strip size
		/// </summary>
		/// <returns></returns>
		internal protected virtual Size CalcSize()
		{
			if (m_Tabs.Count == 0)
			{
				// With no tabs the strip keeps its current size.
				if (Size != DefaultSize)
				{
					return Size;
				}
				return DefaultSize;
			}
			
			int offset = m_iSelectedTabOffset;
			
			if (m_TabStyle == TabStyle.Buttons)
			{
				// Button-style tabs use at least 2 pixels of selected-tab offset, matching
				// FitSize.
				offset = Math.Max(2, m_iSelectedTabOffset);
			}

			// Example: border padding 2 and offset 2 give 4. A top strip with AutoSize, a
			// preferred tabs width of 200 and a first-tab offset of 6 becomes 210 wide, and with
			// TabsHeight 24 it becomes 28 high.
			int padding	= m_iTabBorderPadding + offset;
			
			Size size = Size.Empty;
			Size strip		 = Size;
			
			switch (m_TabAlign)
			{
				case TabAlign.Top:
					if (m_bAutoSize)
					{
						size.Width		= m_Layout.GetPrefferedTabsSize().Width
							+ m_iFirstTabOffset
							+ padding;
					}
					else
					{
						size.Width		= strip.Width;
					}
					size.Height		= m_Layout.TabsHeight	
						+ padding;
					break;
				case TabAlign.Bottom:
					if (m_bAutoSize)
					{
						size.Width		= m_Layout.GetPrefferedTabsSize().Width
							+ m_iFirstTabOffset
							+ padding;
					}
					else
					{
						size.Width		= strip.Width;
					}
					// Bottom and right strips get one extra pixel, matching the extra pixel
					// FitSize adds for those alignments.
					size.Height		= m_Layout.TabsHeight	
						+ padding
						+ 1;
					break;				
				case TabAlign.Left:
					size.Width		= m_Layout.TabsWidth			
						+ padding;
					if (m_bAutoSize)
					{
						size.Height		= m_Layout.GetPrefferedTabsSize().Height
							+ m_iFirstTabOffset
							+ padding;
					}
					else
					{
						size.Height		= strip.Height;
					}
					break;
				case TabAlign.Right:
					size.Width		= m_Layout.TabsWidth			
						+ padding
						+ 1;
					if (m_bAutoSize)
					{
						size.Height		= m_Layout.GetPrefferedTabsSize().Height
							+ m_iFirstTabOffset
							+ padding;
					}
					else
					{
						size.Height		= strip.Height;
					}
					break;
			}

			return size;
		}
		internal protected virtual void SetSelected(NTab tab)
		{
			// Re-selecting the current tab only refreshes the stored reference and scrolls it into
			// view; no event is raised.
			if (tab.m_bSelected)
			{
				m_SelectedTab = tab;
				EnsureVisible(tab);
				return;
			}

			// When text shows only on the selected tab, or a selected font is set, a change of
			// selection changes tab sizes, so everything is remeasured and laid out. Otherwise
			// only the old and new tab bounds, grown by 5 pixels, are repainted.
			bool bCalcTextBounds = m_TextVisibility == TabTextVisibility.SelectedOnly 
				|| SelectedFont != null;
						
			if (m_SelectedTab != null)
			{
				m_SelectedTab.m_bSelected = false;
				
				if (!bCalcTextBounds)
				{
					m_SelectedTab.Update();
					Rectangle oldSelectedBounds = m_SelectedTab.m_Bounds;
					oldSelectedBounds.Inflate(5, 5);
					Invalidate(oldSelectedBounds);
				}
			}

			tab.m_bSelected = true;

			if (!bCalcTextBounds)
			{
				tab.Update();
						
				Rectangle selectedBounds = tab.m_Bounds;
				selectedBounds.Inflate(5, 5);
				Invalidate(selectedBounds);
			}

			m_SelectedTab = tab;

			// MeasureText
			if (bCalcTextBounds)
			{
				Measure();
				// Shrinking must happen after measuring and before the layout, the same order Init
				// uses.
				if (m_TabFitMode == TabFitMode.Shrink)
				{
               m_Layout.ShrinkIfNeeded();
				}

            m_Layout.Layout();
			}
			// If EnsureVisible scrolled, OnFirstTabStartChanged has already relaid, invalidated
			// and updated the buttons, so those steps are repeated here only when no scroll
			// happened.
			bool bScrolled = EnsureVisible(tab);
			
			if (!bScrolled)
			{
				if (bCalcTextBounds)
				{
					Invalidate();
				}

				m_Buttons.UpdateButtonStates();
			}
		
			// Raised once for every real change of selection, including changes made by keys,
			// mnemonics, clicks and the drop-down menu.
			OnSelectedTabChanged(EventArgs.Empty);
		}
		protected virtual void SetHovered(NTab tab)
		{
			// A null tab always clears the hover state, even when hot tracking is off.
			if (tab == null)
			{
				m_Tabs.ClearHovered();
				return;
			}

			if (!m_bHotTrack)
			{
				return;
			}

			m_Tabs.SetHovered(tab);
		}
		protected virtual bool ReorderTabs()
		{
			if (!m_bTabReorder)
			{
				return false;
			}

			// Reordering needs a captured tab, meaning one that was pressed and is still held.
			NTab captured = m_Tabs.GetCapture();
			if (captured == null)
			{
				return false;
			}
		
			Point pt = PointToClient(Control.MousePosition);			
			NTab targetTab = m_Tabs.TabFromPoint (pt);
			if (targetTab == null || targetTab == captured)
			{
				return false;
			}

			// The reordering hook runs before the swap, even when the swap is later reverted.
			OnTabsReordering();

			int capturedIndex = m_Tabs.IndexOf(captured);
			int targetIndex = m_Tabs.IndexOf(targetTab);

			// The captured tab and the tab under the pointer trade places in the collection.
			m_Tabs[capturedIndex] = targetTab;
			m_Tabs[targetIndex] = captured;

         m_Layout.Layout();
			
			//check if the mouse position is within the moved tab bounds
			if (captured.m_Bounds.Contains(pt))
			{
				Refresh();
				OnTabsReordered();
				return true;
			}
			
			//revert the change
			m_Tabs[capturedIndex] = captured;
			// Restores the original order and layout, and no reordered notification is sent.
			m_Tabs[targetIndex] = targetTab;

         m_Layout.Layout();
			return false;
		}
		/// <summary>
		/// Empty hooks for derived strips, called around a tab swap.
		/// </summary>
		protected virtual void OnTabsReordered()
		{}
		protected virtual void OnTabsReordering()
		{}
		protected virtual void UpdateBackColor()
		{
			// Nothing is done until the strip has a parent.
			if (Parent == null)
			{
				return;
			}

			NUIRenderer renderer = Renderer;
			Color bgColor = Color.Empty;

			if (renderer != null)
			{
				// The palette's control color takes precedence; the parent's back color is used
				// only when there is no renderer.
				bgColor = renderer.m_Palette.m_ColorTable.m_Control.Color;
			}
			else
			{
				bgColor = Parent.BackColor;
			}

			// The base color is brightened by 10 and then blended 10% toward the system
			// light-light color, so the strip stands slightly apart from its surroundings.
			bgColor = NColorHelper.IncreaseBrightness(bgColor, 10);
			bgColor = NColorHelper.InterpolateColors(bgColor, System.Drawing.SystemColors.ControlLightLight, 0.1f);

			BackColor = bgColor;
		}
		/// <summary>
		/// Updates the first tab offset based on the target tabstrip style
		/// </summary>
		protected virtual void UpdateFirstTabOffset()
		{
			// Standard and MultiDocument styles start the first tab 6 pixels in, while Buttons
			// starts at 0. Any other style keeps the previous offset.
			switch (m_TabStyle)
			{
				case TabStyle.Standard:
					m_iFirstTabOffset = 6;
					break;
				case TabStyle.MultiDocument:
					m_iFirstTabOffset = 6;
					break;
				case TabStyle.Buttons:
					m_iFirstTabOffset = 0;
					break;
			}
		}
		protected virtual void OnLoad()
		{
			// Recoloring and Init are deferred to this point because colors and measurements
			// depend on the parent and the graphics context.
			m_bLoaded = true;
			UpdateBackColor();
			Init();
		}
		protected virtual void DrawBorder(Graphics g, NTabStripRenderer renderer, Rectangle r)
		{
			// The outline geometry comes from the layout, so the border follows the current tab
			// positions.
			renderer.DrawOutlineRectangle (
				g, 
				r,
				m_Layout.OutlineInfo);
		}
		protected virtual void FitSize(ref int width, ref int height)
		{
			// The padding is the border padding, plus 1 for bottom and right strips, plus at least
			// 2 offset pixels for Buttons or the selected-tab offset for Standard. MultiDocument
			// adds no offset.
			int padding = m_iTabBorderPadding;

			if (m_TabAlign == TabAlign.Bottom || m_TabAlign == TabAlign.Right)
			{
				padding++;
			}
			int offset = Math.Max(2, m_iSelectedTabOffset);
			
			switch (m_TabStyle)
			{
				case TabStyle.Buttons:
					padding += offset;
					break;
				case TabStyle.Standard:
					padding += m_iSelectedTabOffset;
					break;
			}
			
			switch (m_TabAlign)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					// Example: a Top, Standard strip with border padding 2, offset 2 and
					// TabsHeight 20 gets height 24. The result is never below c_Min_TabStrip_Size,
					// 20.
					int newHeight	= m_Layout.TabsHeight;
					
					height			= newHeight
						+ padding;					

					height			= Math.Max(height, c_Min_TabStrip_Size);
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					int newWidth	= m_Layout.TabsWidth;
					
					width			= newWidth
						+ padding;					

					width			= Math.Max(width, c_Min_TabStrip_Size);				
					break;
			}
		}
      /// <summary>
      /// Ensures that an NTab is completely visible in the viewable area
      /// </summary>
      /// <param name="tab"></param>
      public virtual bool EnsureVisible(NTab tab)
      {
         // Scrolling into view applies only when the button panel is shown and tabs are not
         // fitted; otherwise false is returned.
         if (!m_Buttons.Visible || m_TabFitMode != TabFitMode.None)
         {
            return false;
         }   

         Rectangle selBounds = tab.m_Bounds;

         int offset = 0;

         switch (m_TabAlign)
         {
            case TabAlign.Top:
            case TabAlign.Bottom:
               // A tab running into the buttons, keeping a 2-pixel gap, gives a negative offset
               // that shifts the tabs back. Example: buttons at 300 and a tab spanning 250 to 320
               // give 300 - 322 = -22.
               if (selBounds.Right + 2 > m_Buttons.Left)
               {
                  offset = m_Buttons.Left - (selBounds.Right + 2);
               }
               // If that shift would push the tab's start before the first-tab offset, the offset
               // is reduced, so the tab's start wins over its end when the tab is longer than the
               // space.
               if (selBounds.Left + offset < m_iFirstTabOffset)
               {
                  offset += m_iFirstTabOffset - (selBounds.Left + offset);
               }

               break;
            case TabAlign.Left:
            case TabAlign.Right:
               if (selBounds.Bottom + 2 > m_Buttons.Top)
               {
                  offset = m_Buttons.Top - (selBounds.Bottom + 2);
               }

               if (selBounds.Top + offset < m_iFirstTabOffset)
               {
                  offset += m_iFirstTabOffset - (selBounds.Top + offset);
               }

               break;
         }

         if (offset == 0)
         {
            return false;
         }

         // The offset is applied without clamping, and returning true tells SetSelected that the
         // relayout and repaint have already happened.
         m_iFirstTabStart += offset;
         OnFirstTabStartChanged();

         return true;
      }
		public virtual void RemoveEmptySpace()
		{
			// As in EnsureVisible, this applies only with visible buttons, no fit mode and at
			// least two tabs.
			if (!m_Buttons.Visible)
			{
				return;
			}
			
			if (m_TabFitMode != TabFitMode.None)
			{
				return;
			}
			int nCount = m_Tabs.Count;
			
			if (nCount <= 1)
			{
				return;
			}
			
			NTab lastTab = m_Tabs[nCount-1] as NTab;
			
			Rectangle lastTabBounds = lastTab.m_Bounds;
			int offset = 0;
			
			switch (m_TabAlign)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					if (lastTabBounds.Right + 2 < m_Buttons.Left)
					{
						// A gap before the buttons gives a positive offset. Example: start -50,
						// last tab ends at 200 and buttons begin at 260 give 58, and ScrollStrip
						// clamps the resulting 8 to 0, so the strip never scrolls past its start.
						offset = m_Buttons.Left - (lastTabBounds.Right + 2);
               }
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					if (lastTabBounds.Bottom + 2 < m_Buttons.Top)
					{
						offset = m_Buttons.Top - (lastTabBounds.Bottom + 2);
					}
					break;
			}
			
			if (offset == 0)
			{
				return;
			}
			
         ScrollStrip(offset);
		}
      public virtual void ScrollStrip(int amount)
      {
         int oldStart = m_iFirstTabStart;

         m_iFirstTabStart += amount;

         // The start offset never becomes positive, and listeners are notified only when the value
         // actually changes.
         m_iFirstTabStart = Math.Min(0, m_iFirstTabStart);

         if (m_iFirstTabStart != oldStart)
         {
            OnFirstTabStartChanged();
         }
      }
      internal protected virtual bool ShouldUseSelectedFont(bool forMeasure)
      {
         // A hook consulted by Measure; returning false makes measuring ignore the selected font.
         return true;
      }
      protected virtual void OnSelectedTabChanged(EventArgs e)
		{
				// Call Event Handlers that have been added by listeners	
				EventHandler handler = (EventHandler)base.Events[SelectedTabChangedEvent];
				if (handler != null)
				{
					handler(this, e);
				}
		}
		
      internal protected virtual void OnButtonCloseClicked(EventArgs e)
		{
				// Call Event Handlers that have been added by listeners	
				EventHandler handler = (EventHandler)base.Events[CloseButtonClickEvent];
				if (handler != null)
				{
					handler(this, e);
				}
		}
      internal protected virtual void OnButtonScrollLeftClicked()
		{
			// With one tab or none there is nothing to scroll.
			if (m_Tabs.Count <= 1)
			{
				return;
			}

			m_iFirstTabStart += m_iScrollAmount;

			// Moving the tabs right by the scroll amount, clamped at 0. Listeners are notified
			// even when the clamp leaves the value unchanged.
			m_iFirstTabStart = Math.Min(0, m_iFirstTabStart);
			OnFirstTabStartChanged();
		}

      internal protected virtual void OnButtonScrollRightClicked()
		{
			int nCount = m_Tabs.Count;

			if (nCount <= 1)
			{
				return;
			}

			NTab lastTab = m_Tabs[nCount - 1] as NTab;

			Rectangle lastTabBounds = lastTab.m_Bounds;
			int scrollAmount = m_iScrollAmount;
			
			switch (m_TabAlign)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					// The step is shortened so the last tab stops at the buttons minus 2 pixels.
					// Example: amount 20, last tab ends at 290 and buttons begin at 280: 270 <
					// 278, so the amount drops by 8 to 12 and the last tab ends at 278.
					if (lastTabBounds.Right - scrollAmount < m_Buttons.Left - 2)
					{
						scrollAmount -= m_Buttons.Left - 2 - (lastTabBounds.Right - scrollAmount);
					}
					break;
				case TabAlign.Left:
				case TabAlign.Right:
					if (lastTabBounds.Bottom - scrollAmount < m_Buttons.Top - 2)
					{
						scrollAmount -= m_Buttons.Top - 2 - (lastTabBounds.Bottom - scrollAmount);
					}
					break;
			}

			m_iFirstTabStart -= scrollAmount;
			OnFirstTabStartChanged();
		}

      internal protected virtual void OnButtonDropDownClicked()
		{
			int count = m_Tabs.Count;

			if (count == 0)
			{
				return;
			}

			// A second click while the menu is open does nothing, and an empty strip shows no
			// menu.
			if (m_ContextMenu.m_Menu.m_bVisible)
			{
				return;
			}

			// The old commands are disposed and the menu takes the strip's current colors before
			// the list is rebuilt.
			m_ContextMenu.Commands.DisposeChildren();
			m_ContextMenu.Palette.Copy(this.Palette);
			m_ContextMenu.m_Menu.m_IgnoreOpenCommands.OwnerWindows.Add(m_Buttons.m_DropDownButton.Handle);

			// One command is added per tab, in collection order, with the tab stored in Tag so a
			// click can find it again.
			for (int i = 0; i < count; i++)
			{
				NTab tab = m_Tabs[i];
				
				NCommand c = new NCommand();
				c.m_InnerCommand.m_sText = tab.m_sText;
				c.m_InnerCommand.Tag = tab;
				c.m_InnerCommand.m_ImageList = m_ImageList;
				c.m_InnerCommand.m_iImageIndex = tab.m_nImageIndex;
				m_ContextMenu.Commands.Add(c);
			}

			Point pt = m_Buttons.PointToScreen(m_Buttons.m_DropDownButton.Location);
			// The menu opens just below the drop-down button, in screen coordinates.
			pt.Y += m_Buttons.m_DropDownButton.Height + 1;

			m_ContextMenu.Show(m_Buttons.m_DropDownButton, pt);
		}

		protected virtual void OnContextMenuCommandClick(object sender, CommandEventArgs e)
		{
			NCommand com = e.m_Command;

			// Only commands tagged with an NTab select something; any other command is ignored.
			NTab tab = com.m_InnerCommand.Tag as NTab;

			if (tab == null)
			{
				return;
			}

			this.SetSelected(tab);
		}

		protected virtual void OnFirstTabStartChanged()
		{
			// The shared refresh after any change to m_iFirstTabStart: reposition the tabs,
			// repaint, and enable or disable the buttons for the new scroll position.
			m_Layout.Layout();
			Invalidate();
			m_Buttons.UpdateButtonStates();
		}

      /// <summary>
		///		Event that is triggered when a new tab is selected.
		/// </summary>
		public event System.EventHandler SelectedTabChanged
		{
			add 
			{
				// Stored in Control.Events under a static key object and raised by
				// OnSelectedTabChanged.
				base.Events.AddHandler(SelectedTabChangedEvent, value);
			}
			remove 
			{
				base.Events.RemoveHandler(SelectedTabChangedEvent, value);
			}
		}

		/// <summary>
		/// Event that is triggered when the close button for a tab is clicked.
		/// </summary>
		public event System.EventHandler CloseButtonClick
		{
			add 
			{
				// Raised by OnButtonCloseClicked; the strip itself removes no tab.
				base.Events.AddHandler(CloseButtonClickEvent, value);
			}
			remove 
			{
				base.Events.RemoveHandler(CloseButtonClickEvent, value);
			}
		}
      #region Public Methods

      public void UpdateTabs()
      {
         // Public entry point to the full Init rebuild, which does nothing while the strip is
         // suspended.
         Init();
      }

      public void UpdateButtons()
      {
         m_Buttons.UpdateLayout();
      }

      #endregion

      #region Private Methods

      internal Rectangle GetMaskBounds()
      {
         // Requires the parent to be an NTabStripHost, because the host's width, height and button
         // panel are read below.
         NTabStripHost tc = (Parent as NTabStripHost);

         int x = 0;
         int y = 0;
         int width = 0;
         int height = 0;
         if (Left < 0)
         {
            x += Math.Abs(Left);
         }

         int parentButtonWidth = (tc.m_Buttons.Visible)
            ? tc.m_Buttons.Width : 0;
         int parentButtonHeight = (tc.m_Buttons.Visible)
            ? tc.m_Buttons.Height : 0;

         switch (m_TabAlign)
         {
            case TabAlign.Top:
            case TabAlign.Bottom:
               // For horizontal strips the rectangle starts at the first-tab offset, moved right
               // by the part of the strip hidden at a negative Left, and spans the host width
               // minus the host's buttons. Vertical strips do the same with Top and height.
               x = m_iFirstTabOffset;
               if (Left < 0)
               {
                  x += Math.Abs(Left);
               }
               height = Height;
               width = tc.Width - parentButtonWidth;
               break;
            case TabAlign.Left:
            case TabAlign.Right:
               y = m_iFirstTabOffset;
               if (Top < 0)
               {
                  y += Math.Abs(Top);
               }
               width = Width;
               height = tc.Height - parentButtonHeight;
               break;
         }
         return new Rectangle(x, y, width, height);
      }

      internal Size GetSizeOfTabs()
      {
         // Example: three tabs measuring 240 in total, first-tab offset 6, selected offset 2 and
         // tab space 2 give 240 + 6 + 2 + 6 + 2 = 256.
         Size sizeOfTabs = m_Layout.m_TabsSize;

         int count = m_Tabs.Count;

         switch (m_TabAlign)
         {
            case TabAlign.Top:
            case TabAlign.Bottom:
               sizeOfTabs.Width += m_iFirstTabOffset + m_iSelectedTabOffset + count * m_iTabSpace + 2;
               break;
            case TabAlign.Left:
            case TabAlign.Right:
               sizeOfTabs.Height += m_iFirstTabOffset + m_iSelectedTabOffset + count * m_iTabSpace + 2;
               break;
         }
         return sizeOfTabs;
      }
      internal void Init()
      {
         // While suspended the whole rebuild is skipped; Resume(true) calls it later.
         if (m_nSuspendCount > 0)
         {
            return;
         }

         // The offset must be set before UpdateTabsInfo copies it into the layout, measuring must
         // come before shrinking and layout, and the layout must come before CalcSize, which reads
         // TabsWidth and TabsHeight.
         UpdateFirstTabOffset();

         Graphics g = CreateGraphics();
         UpdateTabsInfo();
         Measure(g);
         g.Dispose();

         if (m_TabFitMode == TabFitMode.Shrink)
         {
            m_Layout.ShrinkIfNeeded();
         }

         m_Layout.Layout();

         Size = CalcSize();
         // The first tab is selected when tabs exist and none is selected yet.
         if (m_SelectedTab == null && m_Tabs.Count > 0)
         {
            SetSelected(m_Tabs[0]);
         }
         Invalidate();

         // A hosting NTabStripHost must also relayout, since the strip's size may have changed.
         if (!(Parent is NTabStripHost))
         {
            return;
         }

         (Parent as NTabStripHost).RelayoutAndInvalidate();
      }
      internal void Measure()
      {
         if (m_Tabs.Count == 0)
         {
            return;
         }

         // A temporary Graphics object is created only when there is something to measure, and
         // disposed afterwards.
         Graphics g = CreateGraphics();
         Measure(g);
         g.Dispose();
      }
      internal void Measure(Graphics g)
      {
         if (m_Tabs.Count == 0)
         {
            return;
         }

         NUIRenderer renderer = Renderer;
         if (renderer == null)
         {
            return;
         }

         // The renderer's shared text format may carry the vertical-direction flag from drawing,
         // so it is cleared before measuring.
         renderer.m_TextFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;

         NMeasureStringInfo info = new NMeasureStringInfo(
            g,
            Font,
            renderer.m_TextFormat);

         // The selected font is used only when one is set and ShouldUseSelectedFont allows it.
         if (m_SelectedFont != null && ShouldUseSelectedFont(true))
         {
            info.SelectedFont = m_SelectedFont;
         }

         m_Layout.Measure(info);
      }
      internal void UpdateTabsInfo()
      {
         // Takes a snapshot of the strip's settings for the layout, so each setting change needs
         // another Init to reach the layout.
         NTabInfo info = new NTabInfo(m_TabAlign, m_TabStyle, Palette);
         
         NPalette csl = Palette;

         if (csl != null)
         {
            // In automatic mode the palette decides: spacing 0 when OverrideDefaultTabSpace is
            // set, otherwise 1, ignoring TabSpace. Manual mode, or no palette, uses TabSpace.
            if (csl.TabSpaceMode == TabSpaceMode.Automatic)
            {
               info.TabSpace = csl.OverrideDefaultTabSpace ? 0 : 1;
            }
            else
            {
               info.TabSpace = m_iTabSpace;	
            }
         }
         else
         {
            info.TabSpace = m_iTabSpace;	
         }	
         info.FirstTabOffset = m_iFirstTabOffset;
         info.SelectedTabOffset = m_iSelectedTabOffset;
         info.HotTrack = m_bHotTrack;
         info.CurveWidth = m_iTabCurveWidth;
         info.Height = m_iTabHeight;
         info.ImageList = m_ImageList;
         info.ImageSize = m_ImageSize;
         info.Parent = this;
         info.FitMode = m_TabFitMode;
         info.TextOrientation = m_TextOrientation;
         info.TextVisibility = m_TextVisibility;
         m_Layout.SetTabInfo(info);
         // The layout's resize info is given the current size before measuring and layout.
         m_Layout.m_ResizeInfo.NewSize = Size;
      }

      internal bool areTabsLargerThanControl()
      {
         // In the designer this reports true, which makes OnMouseMove skip hover tracking.
         if (DesignMode)
         {
            return true;
         }

         return m_bIsHordzontalLayout;
      }

      internal bool shouldAdjustOffset(int width, int height)
      {
         // While suspended the scroll offset is left alone.
         if (m_nSuspendCount > 0)
         {
            return false;
         }

         GetSizeOfTabs();

         int oldOffset  = m_iFirstTabStart;

         int diffNeeded = 0;
         
         switch (m_TabAlign)
         {
            case TabAlign.Top:
            case TabAlign.Bottom:
               // When a scrolled strip grows, the start moves by the growth, clamped at 0.
               // Example: start -30 with width 300 to 320 gives -10; 300 to 350 gives 20, clamped
               // to 0. Shrinking leaves the start unchanged.
               if (width >= Width && m_iFirstTabStart < 0)
               {
                  diffNeeded = width - Width;
               }
               break;
            case TabAlign.Left:
            case TabAlign.Right:
               if (height >= Height && m_iFirstTabStart < 0)
               {
                  diffNeeded = height - Height;
               }
               break;
         }

         m_iFirstTabStart += diffNeeded; 
         m_iFirstTabStart = Math.Min(0, m_iFirstTabStart);

         // True only when the start actually moved, telling SetBoundsCore to relayout.
         return oldOffset != m_iFirstTabStart;
      }
     
      #endregion

      #region Properties
      /// <summary>
		/// Gets or sets a value indicating whether the tabstrip control will have scroll arrows.
		/// </summary>
		[Description("Gets or sets a value indicating whether the tabstrip control will have scroll arrows.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(false)]
		public bool HasArrows
		{
			get
			{
				return m_Buttons.m_ShowScroll;
			}
			set 
			{
				// No change is made when the value is unchanged or when tabs are fitted, since
				// fitted strips show no scroll buttons.
				if (value == m_Buttons.m_ShowScroll)
				{
					return;
				}

				if (m_TabFitMode != TabFitMode.None)
				{
					return;
				}

				m_Buttons.SetShowScroll(value);
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether the tabstrip control will have a close button.
		/// </summary>
		[Description("Gets or sets a value indicating whether the tabstrip control will have a close button.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(false)]
		public bool HasClose
		{
			get
			{
				return m_Buttons.m_ShowClose;
			}
			set 
			{
				if (value == m_Buttons.m_ShowClose)
				{
					return;
				}
				// Close button changes are ignored while a fit mode is active; setting a fit mode
				// also hides this button.
				if (m_TabFitMode != TabFitMode.None)
				{
					return;
				}

				m_Buttons.SetShowClose(value);
			}
		}
		/// <summary>
		/// Gets or sets a value whether the tabstrip will have a drop-down button for selecting the currently active tab.
		/// </summary>
		[Description("Gets or sets a value whether the tabstrip will have a drop-down button for selecting the currently active tab.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(false)]
		public bool HasDropDown
		{
			get
			{
				return m_Buttons.m_ShowDropDown;
			}
			set
			{
				if (value == m_Buttons.m_ShowDropDown)
				{
					return;
				}
				// Also ignored while fitted, although setting a fit mode hides only the scroll and
				// close buttons, not this one.
				if (m_TabFitMode != TabFitMode.None)
				{
					return;
				}

				m_Buttons.SetShowDropDown(value);
			}
		}
		[Browsable(false)]
		public bool Selectable
		{
			get
			{
				return m_bSelectable;
			}
			set
			{
				// Keeps the control style, TabStop and the field in step; the field also decides
				// focus on click and the WndProc result for message 0x21.
				m_bSelectable = value;
				SetStyle(ControlStyles.Selectable, value);
				base.TabStop = value;
				Refresh();
			}
		}
		/// <summary>
		/// Gets or sets the tab alignment for the strip.
		/// </summary>
		[Description("Gets or sets the tab alignment for the strip.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(TabAlign.Top)]
		public TabAlign TabAlign
		{
			get
			{
				return m_TabAlign;
			}
			set
			{
				if (m_TabAlign == value)
				{
					return;
				}

				m_TabAlign = value;
				
				// Alignment changes the strip's size, offsets and layout, so a full Init is needed
				// before repainting.
				Init();
				Refresh();
			}
		}
		/// <summary>
		/// Gets or sets the fitting mode for the tabs.
		/// </summary>
		[Description("Gets or sets the fitting mode for the tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(TabFitMode.None)]
		public TabFitMode TabFitMode
		{
			get
			{
				return m_TabFitMode;
			}
			set
			{
				if (m_TabFitMode == value)
				{
					return;
				}

				// Entering any fit mode hides the scroll and close buttons before the rebuild.
				if (value != TabFitMode.None)
				{
					m_Buttons.SetShowScroll(false);
					m_Buttons.SetShowClose(false);
				}
				m_TabFitMode = value;
				
				Init();
				Refresh();
			}
		}
		/// <summary>
		/// Gets or sets the style of the tabs.
		/// </summary>
		[Description("Gets or sets the style of the tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(TabStyle.Standard)]
		public TabStyle TabStyle
		{
			get
			{
				return m_TabStyle;
			}
			set
			{
				if (m_TabStyle == value)
				{
					return;
				}

				m_TabStyle = value;
				// Style changes the first-tab offset and paddings, which Init recomputes.
				Init();
			}
		}
		/// <summary>
		/// Gets the collection of NTab objects.
		/// </summary>
		[Description("Gets the collection of NTab objects.")]
		[Category("Nevron.TabStrip")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NTabCollection	Tabs
		{
			get
			{
				return m_Tabs;
			}		
		}
		/// <summary>
		/// Gets or sets a value whether user can reorder tabs using mouse dragging.
		/// </summary>
		[Description("Gets or sets a value whether user can reorder tabs using mouse dragging.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(false)]
		public bool AllowTabReorder
		{
			get
			{
				return m_bTabReorder;
			}
			set
			{
				// Checked only when a drag happens, in ReorderTabs.
				m_bTabReorder = value;
			}
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NTab SelectedTab
		{
			get
			{
				return m_SelectedTab;
			}
			set
			{
				// Null, the current tab, or a tab outside this strip's collection are ignored
				// without raising an event.
				if (value == null || value == m_SelectedTab)
				{
					return;
				}
				
				if (m_Tabs.IndexOf(value) == -1)
				{
					return;
				}

				SetSelected(value);
			}
		}
		/// <summary>
		/// Gets or sets index of the selected tab
		/// </summary>
		[DefaultValue(0)]
		[Browsable(false)]
		public int SelectedIndex
		{
			get
			{
				if (m_SelectedTab == null)
				{
					// -1 means no tab is selected.
					return -1;	
				}

				return m_Tabs.IndexOf(m_SelectedTab);
			}
			set
			{
				// Out-of-range or unchanged indexes are ignored.
				if (value < 0 || value > (m_Tabs.Count - 1))
				{
					return;
				}

				if (value == SelectedIndex)
				{
					return;
				}

				NTab tab = m_Tabs[value];

				SetSelected(tab);
			}
		}
		/// <summary>
		/// Gets or sets a value whether each tab will display feedback when hovered.
		/// </summary>
		[Description("Gets or sets a value whether each tab will display feedback when hovered.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(true)]
		public bool HotTrack
		{
			get
			{
				return m_bHotTrack;
			}
			set
			{
				// Takes effect on the next mouse move or leave; no repaint is done here.
				m_bHotTrack = value;
			}
		}
		/// <summary>
		/// Gets or sets a value whether the tabstrip has border.
		/// </summary>
		[Description("Gets or sets a value whether the tabstrip has border.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(true)]
		public bool HasBorder
		{
			get
			{
				return m_bShowBorder;
			}
			set
			{
				if (m_bShowBorder == value)
				{
					return;
				}

				m_bShowBorder = value;

				Refresh();
			}
		}
		/// <summary>
		/// Gets or sets a value whether the tabstrip will autosize itself.
		/// </summary>
		[Description("Gets or sets a value whether the tabstrip will autosize itself.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(true)]
		public bool AutoSize
		{
			get
			{
				return m_bAutoSize;
			}
			set
			{
				if (m_bAutoSize == value)
				{
					return;
				}

				m_bAutoSize = value;

				// Turning AutoSize on resizes the strip at once; turning it off keeps the current
				// size.
				if (m_bAutoSize)
				{
					Size = CalcSize();
				}
			}
		} 
		/// <summary>
		/// Gets or sets the image list associated with the tab strip.
		/// </summary>
		[Description("Gets or sets the image list associated with the tab strip.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(null)]
		public ImageList ImageList
		{
			get
			{
				return m_ImageList;
			}
			set
			{
				// Init runs even when the same list is assigned again.
				m_ImageList = value;
				Init();
			}
		}
		[Description("Gets or sets the width of the curve that is used to round the tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(4)]
		public int TabCurveWidth
		{
			get
			{
				return m_iTabCurveWidth;
			}
			set
			{
				if (value == m_iTabCurveWidth)
				{
					return;
				}

				m_iTabCurveWidth = value;

				// Init runs only when tabs exist, but the strip is repainted either way.
				if (m_Tabs.Count > 0)
				{
					this.Init();
				}
				this.Refresh();
			}
		}
		/// <summary>
		/// Gets or sets a value indicating the offset of the selected tab.
		/// </summary>
		[Description("Gets or sets a value indicating the offset of the selected tab.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(2)]
		public int SelectedTabOffset
		{
			get
			{
				return m_iSelectedTabOffset;
			}
			set
			{
				if (value == m_iSelectedTabOffset)
				{
					return;
				}
				// Clamped to the range 0 to c_Min_Size. Example: 5 becomes 2 and -1 becomes 0.
				value = Math.Min(c_Min_Size, value);
				value = Math.Max(0, value);

				m_iSelectedTabOffset = value;

				if (m_Tabs.Count > 0)
				{
					this.Refresh();
				}
			}
		}
		/// <summary>
		/// Gets or sets the amount among separate tabs.
		/// </summary>
		[Description("Gets or sets the amount among separate tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(2)]
		public int TabSpace
		{
			get
			{
				return m_iTabSpace;
			}
			set
			{
				if (value == m_iTabSpace)
				{
					return;
				}

				// Negative spacing becomes 0.
				value = Math.Max(0, value);
				m_iTabSpace = value;
				this.Init();
			}
		}
		[Description("Gets or sets the horizontal spacing in tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(5)]
		public int TabWidthPadding
		{
			get
			{
				return m_iTabWidthPadding;
			}
			set
			{
				if (value == m_iTabWidthPadding)
				{
					return;
				}

				// Never below c_Min_Size, so 0 becomes 2.
				value = Math.Max(c_Min_Size, value);

				m_iTabWidthPadding = value;	
				this.Init();
			}
		}
		[Description("Gets or sets the vertical spacing in tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(2)]
		public int TabHeightPadding
		{
			get
			{
				return m_iTabHeightPadding;
			}
			set
			{
				if (value == m_iTabHeightPadding)
				{
					return;
				}
				// Never below c_Min_Size, so 0 becomes 2.
				value = Math.Max(c_Min_Size, value);

				m_iTabHeightPadding = value;	
				this.Init();
			}
		}
		[Description("Gets or sets the padding of the tabs from the border.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(2)]
		public int TabBorderPadding
		{
			get
			{
				return m_iTabBorderPadding;
			}
			set
			{
				if (value == m_iTabBorderPadding)
				{
					return;
				}
				// Negative padding becomes 0.
				value = Math.Max(0, value);
				m_iTabBorderPadding = value;
				this.Init();
			}
		}		
		[Description("Gets or sets the amount among separate tabs.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(-1)]
		public int MaxSize
		{
			get
			{
				return m_iMaxSize;
			}
			set
			{
				if (value == m_iMaxSize)
				{
					return;
				}

				// -1 is kept as given; any other value is raised to at least twice c_Min_Size, so
				// -5 or 3 becomes 4.
				if (value != -1)
				{
					value = Math.Max(c_Min_Size * 2, value);
				}

				m_iMaxSize = value;	
				this.Init();
			}
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int DrawTextFlags
		{
			get
			{
				return m_iDrawTextFlags;
			}
			set
			{
				if (value == m_iDrawTextFlags)
				{
					return;
				}

				m_iDrawTextFlags = value;	
				// A change triggers a full Init.
				this.Init();
			}
		}

		/// <summary>
		/// Gets or sets the orientation for the tabs text.
		/// </summary>
		[Description("Gets or sets the orientation for the tabs text.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(TextOrientation.Automatic)]
		public TextOrientation TextOrientation
		{
			get
			{
				return m_TextOrientation;
			}
			set
			{
				if (m_TextOrientation == value)
				{
					return;
				}

				m_TextOrientation = value;
				// A change triggers a full Init.
				this.Init();
			}
		}
		/// <summary>
		/// Gets or sets a value whether a selected tab will display focus rect.
		/// </summary>
		[Description("Gets or sets a value whether a selected tab will display focus rect.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(true)]
		public bool ShowFocusRect
		{
			get
			{
				return m_bShowFocusRect;
			}
			set
			{
				// The repaint happens even when the value is unchanged.
				m_bShowFocusRect = value;
				Refresh();
			}
		}
		/// <summary>
		/// Gets or sets the Font object to be used when rendering selected tab's text.
		/// </summary>
		[Description("Gets or sets the Font object to be used when rendering selected tab's text.")]
		[Category("Nevron.TabStrip")]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual Font SelectedFont
		{
			get
			{
				return m_SelectedFont;
			}
			set
			{
				// Fonts are compared by reference. A new font triggers remeasuring, and a non-null
				// selected font also makes SetSelected remeasure on every change of selection.
				if (m_SelectedFont == value)
				{
					return;
				}

				m_SelectedFont = value;
				this.Init();
			}
		}

      /// <summary>
      /// Gets or sets a value indicating who to display text on tabs.
      /// </summary>
      [Description("Gets or sets a value indicating who to display text on tabs.")]
      [Category("Nevron.TabStrip")]
      [DefaultValue(TabTextVisibility.All)]
      public TabTextVisibility TextVisibility
      {
         get
         {
            return m_TextVisibility;
         }
         set
         {
            // SelectedOnly also makes SetSelected remeasure and lay out on every change of
            // selection.
            if (m_TextVisibility == value)
            {
               return;
            }
            m_TextVisibility = value;
            Init();
         }
      }

      /// <summary>
      /// Hidden from the designer because UpdateBackColor computes the color from the palette or
      /// the parent.
      /// </summary>
      [Browsable(false)]
      [EditorBrowsable(EditorBrowsableState.Never)]
      public new Color BackColor
      {
         get { return base.BackColor; }
         set
         {
            base.BackColor = value;
         }
      }
      [NObfuscatorVisible(false)]
      private bool ShouldSerializeBackColor()
      {
         // Returning false keeps the computed background color out of the designer-generated code.
         return false;
      }
      [Browsable(false)]
      [EditorBrowsable(EditorBrowsableState.Never)]
      public new Color ForeColor
      {
         get { return base.ForeColor; }
         set
         {
            base.ForeColor = value;
         }
      }
      [NObfuscatorVisible(false)]
      private bool ShouldSerializeForeColor()
      {
         // Returning false keeps the foreground color out of the designer-generated code.
         return false;
      }


      #endregion

      #region Fields

      /// <summary>
      /// Set only through the Renderer property, which rejects other renderer types and links the
      /// renderer back to this strip.
      /// </summary>
      internal NTabStripRenderer m_Renderer;
		/// <summary>
		/// Set on mouse down and cleared by the next mouse move, which is then ignored.
		/// </summary>
		internal bool m_bMouseDownPending;
		internal ImageList m_ImageList;
		internal bool m_bLoaded;
		/// <summary>
		/// Nesting depth of Suspend calls; while above zero, Init, resize-driven button layout and
		/// offset changes are skipped.
		/// </summary>
		internal int m_nSuspendCount;
		/// <summary>
		/// Step in pixels used by the scroll buttons.
		/// </summary>
		internal int m_iScrollAmount;
		
		/// <summary>
		/// Scroll position of the tabs along the strip; it is zero or negative whenever it is set
		/// through ScrollStrip, the left-scroll button or shouldAdjustOffset.
		/// </summary>
		internal int m_iFirstTabStart;
		/// <summary>
		/// Gap before the first tab, set by UpdateFirstTabOffset from the tab style.
		/// </summary>
		protected internal int m_iFirstTabOffset;
		protected internal int m_iTabSpace;
		internal int m_iSelectedTabOffset;
		internal TabTextVisibility m_TextVisibility;
		internal int m_iTabCurveWidth;
		protected internal int m_iTabBorderPadding;
		internal int m_iMaxSize;
		internal NTabCollection m_Tabs;
		/// <summary>
		/// Measures and positions the tabs from the settings that UpdateTabsInfo copies into it.
		/// </summary>
		internal NTabLayout m_Layout;
		/// <summary>
		/// Holds the scroll, close and drop-down buttons; its Left or Top edge bounds the visible
		/// tab area.
		/// </summary>
		internal TabStripButtonPanel m_Buttons;

      internal Size m_ImageSize;

		/// <summary>
		/// Property values
		/// </summary>
		internal bool m_bShowBorder;
		internal Font m_SelectedFont;
		internal bool m_bSelectable;
		internal bool m_bHotTrack;
		internal bool m_bTabReorder;
		internal bool m_bAutoSize;
		internal bool m_bShowFocusRect;
      internal bool m_bIsHordzontalLayout;
		internal bool m_IsMouseOverControl;

      internal int m_iTabHeight;

      internal int m_iTabHeightPadding;
      internal int m_iTabWidthPadding;
      internal int m_iDrawTextFlags;
		
      internal TabAlign m_TabAlign;
		internal TabStyle m_TabStyle;
		internal TabFitMode m_TabFitMode;
		internal TextOrientation m_TextOrientation;

      /// <summary>
      /// The selected tab, or null; changed only through SetSelected and cleared on disposal.
      /// </summary>
      internal NTab m_SelectedTab;
      /// <summary>
      /// Rebuilt with one command per tab each time the drop-down button opens it.
      /// </summary>
      internal NContextMenu m_ContextMenu;

		/// <summary>
		/// Keys for the handlers kept in the control's event list.
		/// </summary>
		private static readonly object SelectedTabChangedEvent = new object();
		private static readonly object CloseButtonClickEvent = new object();
		/// <summary>
		/// Bounds several numeric properties: the most a selected-tab offset can be and the least a
		/// padding can be.
		/// </summary>
		internal static int c_Min_Size = 2;
		/// <summary>
		/// Least thickness in pixels FitSize allows the strip.
		/// </summary>
		internal static int c_Min_TabStrip_Size = 20;
      #endregion
   }
}
