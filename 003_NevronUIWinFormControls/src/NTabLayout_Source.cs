namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Tab strip hosted inside an NTabControl; it creates no renderer of its own and borrows the
	/// one of the control two parents up, so palette changes are ignored here.
	/// </summary>
	internal class NTabControlStrip : NTabStrip
	{
		internal NTabControlStrip()
		{
		}

		protected override NTabStripRenderer CreateRendererCore()
		{
			return null;
		}

		public override void ApplyPalette(NPalette palette)
		{
		}

		/// <summary>
		/// Resolves to the grandparent control's renderer, so this strip must sit two levels below
		/// an NTabControl; the cast throws if the grandparent is of another type. A disposed
		/// renderer is reported as null so callers skip drawing rather than use it. Setting is
		/// ignored.
		/// </summary>
		public override NUIRenderer Renderer
		{
			get
			{
				if (this.Parent == null || this.Parent.Parent == null)
				{
					return null;
				}

				NUIRenderer result = ((NTabControl) this.Parent.Parent).m_Renderer;

				if (result.m_bDisposed)
				{
					return null;
				}

				return result;
			}
			set
			{
			}
		}

		/// <summary>
		/// In the Windows classic theme only, a one-pixel highlight is drawn at the corner where
		/// the tab strip meets the page border; the corner depends on alignment. The shared
		/// renderer pen keeps the colour set here afterwards.
		/// </summary>
		protected override void DrawBorder(System.Drawing.Graphics g, NTabStripRenderer renderer, System.Drawing.Rectangle r)
		{
			base.DrawBorder(g, renderer, r);

			if (!renderer.m_Palette.IsWindowsClassicThemeEnabled)
				return;

			System.Drawing.Color light = renderer.m_Palette.m_ColorTable.m_Control.Color;
			System.Drawing.Color lightLight = NColorHelper.LightLight(light);
			System.Drawing.Pen pen = renderer.m_Pen;

			switch (this.m_Layout.m_Info.Align)
			{
				case TabAlign.Top:
					pen.Color = lightLight;
					g.DrawLine(pen, r.Left - 1, r.Bottom - 1, r.Left, r.Bottom - 1);
					break;

				case TabAlign.Bottom:
				case TabAlign.Right:
					pen.Color = lightLight;
					g.DrawLine(pen, r.Left - 1, r.Top, r.Left, r.Top);
					break;

				case TabAlign.Left:
					pen.Color = lightLight;
					g.DrawLine(pen, r.Right - 1, r.Top - 1, r.Right - 1, r.Top);
					break;
			}
		}

		/// <summary>
		/// Gap before the first tab per style; other style values leave the previous offset
		/// unchanged.
		/// </summary>
		protected override void UpdateFirstTabOffset()
		{
			switch (this.m_TabStyle)
			{
				case TabStyle.Standard:
					this.m_iFirstTabOffset = 2;
					break;

				case TabStyle.MultiDocument:
					this.m_iFirstTabOffset = 6;
					break;

				case TabStyle.Buttons:
					this.m_iFirstTabOffset = 0;
					break;
			}
		}
	}









	/// <summary>
	/// Provides layout capabilities for a group of tabs. 
	/// </summary>
	public partial class NTabLayout
	{
		/// <summary>
		/// The tab collection to layout.
		/// </summary>
		internal NTabCollection m_Tabs;

		/// <summary>
		/// The associated info to build the tab layout.
		/// </summary>
		internal NTabInfo m_Info;

		/// <summary>
		/// Last information about the tab control resize event.
		/// </summary>
		internal NResizeInfo m_ResizeInfo;

		/// <summary>
		/// Maximum width of a tab without reduction.
		/// </summary>
		internal int m_iMaxTabWidth;

		/// <summary>
		/// Maximum height of a tab without reduction.
		/// </summary>
		internal int m_iMaxTabHeight;

		/// <summary>
		/// Size of the tabs.
		/// </summary>
		internal System.Drawing.Size m_TabsSize;

		/// <summary>
		/// Prefered size of the the tabs.
		/// </summary>
		internal System.Drawing.Size m_PreferredTabsSize;

		/// <summary>
		/// Creates an instance of a tab layout object.
		/// </summary>
		public NTabLayout()
		{
			this.m_Info = NTabInfo.Default;
		}

		/// <summary>
		/// Creates an instance of a tab layout object.
		/// </summary>
		/// <param name="tabs">Collection of tabs to layout</param>
		public NTabLayout(NTabCollection tabs)
		{
			this.m_Tabs = tabs;
			this.m_Info = NTabInfo.Default;
		}

		/// <summary>
		/// Sets the associated tab collection.
		/// </summary>
		/// <param name="tabs">Tab collection to set</param>
		public void SetCollection(NTabCollection tabs)
		{
			this.m_Tabs = tabs;
		}

		/// <summary>
		/// Sets the associated tab info.
		/// </summary>
		/// <param name="info">Info to set</param>
		public void SetTabInfo(NTabInfo info)
		{
			this.m_Info = info;

			if (this.m_Tabs != null)
				this.UpdateTabs();
		}

		/// <summary>
		/// Layouts the tabs.
		/// </summary>
		public void Layout()
		{
			// Nothing to lay out for a missing or empty collection; the other public methods below
			// assume a non-null collection.
			if (this.m_Tabs == null || this.m_Tabs.Count == 0)
				return;

			switch (this.m_Info.Style)
			{
				case TabStyle.Standard:
					this.LayoutStandard();

					break;

				case TabStyle.Buttons:
					this.LayoutButtons();

					break;

				case TabStyle.MultiDocument:
					this.LayoutMultiDocument();

					break;
			}

			// Runs after positioning so each tab updates with its final bounds and first/last
			// flags.
			this.UpdateTabs();
		}

		/// <summary>
		/// Gets the prefered size of the tabs.
		/// </summary>
		/// <returns>Prefered size of the tabs</returns>
		public System.Drawing.Size GetPrefferedTabsSize()
		{
			int w = 0;
			int h = 0;

			int tabCount = this.m_Tabs.Count;
			for (int i = 0; i < tabCount; i++)
			{
				System.Drawing.Rectangle r = this.m_Tabs[i].m_PreferredBounds;
				
				switch (this.m_Info.Align)
					{
						case TabAlign.Top:
						case TabAlign.Bottom:
					
							switch (this.m_Info.Style)
							{
								case TabStyle.Standard:
									w += r.Width + 2;

									break;

								case TabStyle.Buttons:
									w += r.Width + 5;

									break;

								case TabStyle.MultiDocument:
									w += r.Width;

									break;
							}

							h = System.Math.Max(r.Height, h);

							break;
				
						case TabAlign.Left:
						case TabAlign.Right:
					
							switch (this.m_Info.Style)
							{
								case TabStyle.Standard:
									h += r.Height + 2;

									break;

								case TabStyle.Buttons:
									h += r.Height + 5;

									break;

								case TabStyle.MultiDocument:
									h += r.Height;

									break;
							}

							w = System.Math.Max(r.Width, w);

							break;
					} 
			} 

			return new System.Drawing.Size(w, h);
		}

		/// <summary>
		/// Fills all tab bounds by using the maximum size of
		/// the tabs (mw, mh) and calculates the accumulated
		/// size (aw, ah).
		/// </summary>
		internal void UpdateTabBounds()
		{
			// Take a reference to the information about the titles
			NTab tab;

			// Reset prefered size
			int tabCount = this.m_Tabs.Count;
			this.m_PreferredTabsSize = System.Drawing.Size.Empty;

			// Fill all bounds with the mw anf mh and calculate aw and ah
			for (int i = 0; i < tabCount; i++)
			{
				tab = this.m_Tabs[i];

				switch (this.m_Info.Align)
				{
					case TabAlign.Top:
					case TabAlign.Bottom:
						tab.m_Bounds.Height = this.m_iMaxTabHeight;

						this.m_PreferredTabsSize.Width += tab.m_Bounds.Width;
						this.m_PreferredTabsSize.Height = this.m_iMaxTabHeight;

						break;

					case TabAlign.Left:
					case TabAlign.Right:
						tab.m_Bounds.Width = this.m_iMaxTabWidth;

						this.m_PreferredTabsSize.Width = this.m_iMaxTabWidth;
						this.m_PreferredTabsSize.Height += tab.m_Bounds.Height;

						break;
				}
			}
		}

		/// <summary>
		/// Layouts the tabs as for standard style
		/// </summary>
		internal void LayoutStandard()
		{
			// Initialize the X and Y coordinates.
			// They are calculated from the border width.
			// The first coordinate we calculate in coordinate space.
			// The second coordinate we calculate in distance space.
			int borderWidth = this.m_Info.Parent.m_iFirstTabStart;
			// Both running coordinates start at the same value; only one is advanced, depending on
			// alignment.
			int iFirstCoord = borderWidth + this.m_Info.FirstTabOffset;
			int iSecondCoord = borderWidth + this.m_Info.FirstTabOffset;
			int tabSpace = this.m_Info.TabSpace;

			// Position tabs now.
			NTab tab;
			int tabCount = this.m_Tabs.Count;
			int selectedOffset = this.m_Info.SelectedTabOffset;

			// The parent is dereferenced a few lines above, so a null parent already fails there;
			// this check does not prevent that.
			if (this.m_Info.Parent != null)
				selectedOffset += this.m_Info.Parent.m_iTabBorderPadding;
			
			for (int i = 0; i < tabCount; i++)
			{
				tab = this.m_Tabs[i];

				switch (this.m_Info.Align)
					{
						case TabAlign.Top:
						case TabAlign.Bottom:
					
							tab.m_Bounds.X = iFirstCoord;
							// Top-aligned tabs start lower by the selected offset plus border
							// padding, leaving room for the selected tab to be drawn raised;
							// bottom-aligned tabs start at zero. Left/right mirror this on X.
							tab.m_Bounds.Y = this.m_Info.Align == TabAlign.Top ? selectedOffset : 0;
							iFirstCoord += tab.m_Bounds.Width + tabSpace;

							break;

						case TabAlign.Left:
						case TabAlign.Right:
					
							tab.m_Bounds.Y = iSecondCoord;
							tab.m_Bounds.X = this.m_Info.Align == TabAlign.Left ? selectedOffset : 0;
							iSecondCoord += tab.m_Bounds.Height + tabSpace;

							break;
					}
			} 
		}

		/// <summary>
		/// Layouts the tabs as for button style.
		/// </summary>
		internal void LayoutButtons()
		{
			// Used to get the border with from the parent
			int borderWidth = this.m_Info.Parent.m_iFirstTabStart;
			int iFirstCoord = borderWidth + this.m_Info.FirstTabOffset;
			int iSecondCoord = borderWidth + this.m_Info.FirstTabOffset;

			// Position tabs
			NTab tab;
			int tabCount = this.m_Tabs.Count;

			for (int i = 0; i < tabCount; i++)
			{
				tab = this.m_Tabs[i];

				// Narrow in align driection but don't cover the selected tab
				switch (this.m_Info.Align)
				{
					case TabAlign.Top:
					case TabAlign.Bottom:
						tab.m_Bounds.X = iFirstCoord;
						// Buttons sit 1 pixel in from the outer edge on top/left and 3 on
						// bottom/right, with a fixed 5-pixel gap between buttons, matching the 5
						// counted in the preferred size.
						tab.m_Bounds.Y = (this.m_Info.Align == TabAlign.Top) ? 1 : 3;
						iFirstCoord += tab.m_Bounds.Width + 5;

						break;

					case TabAlign.Left:
					case TabAlign.Right:
						tab.m_Bounds.Y = iSecondCoord;
						tab.m_Bounds.X = this.m_Info.Align == TabAlign.Left ? 1 : 3;
						iSecondCoord += tab.m_Bounds.Height + 5;

						break;
				}
			}
		}

		/// <summary>
		/// Layouts the tabs as for MultiDocument style.
		/// </summary>
		internal void LayoutMultiDocument()
		{
			// Used to get the border with from the parent
			int borderWidth = this.m_Info.Parent.m_iFirstTabStart;
			int iFirstCoord = borderWidth + this.m_Info.FirstTabOffset;
			int iSecondCoord = borderWidth + this.m_Info.FirstTabOffset;

			// Position tabs
			NTab tab;
			int tabCount = this.m_Tabs.Count;
			int borderPadding = this.m_Info.Parent.m_iTabBorderPadding;


			for (int i = 0; i < tabCount; i++)
			{
				tab = this.m_Tabs[i];

					switch (this.m_Info.Align)
					{
						case TabAlign.Top:
						case TabAlign.Bottom:
							tab.m_Bounds.X = iFirstCoord;
							tab.m_Bounds.Y = this.m_Info.Align == TabAlign.Top ? borderPadding : 0;
							// MultiDocument tabs abut with no gap between them.
							iFirstCoord += tab.m_Bounds.Width;
	
							break;

						case TabAlign.Left:
						case TabAlign.Right:
							tab.m_Bounds.Y = iSecondCoord;
							tab.m_Bounds.X = this.m_Info.Align == TabAlign.Left ? borderPadding : 0;
							iSecondCoord += tab.m_Bounds.Height;

							break;
					}
			}
		}

		/// <summary>
		/// Function that hooks the resize event.
		/// </summary>
		/// <param name="info">Information to pass</param>
		internal void OnResize(NResizeInfo info)
		{
			// Take a pointer to the info
			this.m_ResizeInfo = info;

			// Recieve the eventHandled flag
			bool handled = false;

			// Switch the fit mode
			TabFitMode fitMode = this.m_Info.FitMode;
			
			// Only the Shrink fit mode reacts to resizing; the layout is redone only when
			// shrinking actually changed bounds.
			if (fitMode == TabFitMode.Shrink)
				handled = this.ShrinkTabs();

			// If this event is handled also relayout the tabs because
			// the parent control is resized we need to update the layout.

			if (handled)
					this.Layout();
		}

		/// <summary>
		/// Shrinks the current width (or height) of all tabs headers to
		/// fit into the new size of the parent control.<br>
		/// Also handles all align types that belong to the text orientation.
		/// </summary>
		internal bool ShrinkTabs()
		{
			// Do nothing when the title and alignement are not sutable
			System.Drawing.Size tabsSize = this.GetTabsSize();
            NTabShrinkInfo shrinkInfo = NTabShrinkInfo.Empty;
			int tabCount = this.m_Tabs.Count;

			switch (this.m_Info.Align)
			{
				case TabAlign.Top:
				case TabAlign.Bottom:
					if (this.m_Info.TextOrientation == TextOrientation.Vertical90 || this.m_Info.TextOrientation == TextOrientation.Vertical270)
						return false;

					shrinkInfo.SizeToFit = this.m_ResizeInfo.NewSize.Width - this.m_Info.FirstTabOffset;

					switch (this.m_Info.Style)
					{
						case TabStyle.MultiDocument:
							shrinkInfo.SizeToFit -= (tabCount + 2);

							break;

						case TabStyle.Buttons:
							shrinkInfo.SizeToFit -= (tabCount * 5);

							break;

						case TabStyle.Standard:
							shrinkInfo.SizeToFit -= (tabCount * 3 + 2);

							break;
					}

					shrinkInfo.CurrentSize = tabsSize.Width;
					shrinkInfo.PrefferedSize = this.m_PreferredTabsSize.Width;

					this.ShrinkWidths(shrinkInfo);

					break;

				case TabAlign.Left:
				case TabAlign.Right:

					if (this.m_Info.TextOrientation == TextOrientation.Horizontal)
						return false;

					shrinkInfo.SizeToFit = this.m_ResizeInfo.NewSize.Height - this.m_Info.FirstTabOffset;

					switch (this.m_Info.Style)
					{
						case TabStyle.MultiDocument:
							shrinkInfo.SizeToFit -= (tabCount + 2);

							break;

						case TabStyle.Buttons:
							shrinkInfo.SizeToFit -= (tabCount * 5);

							break;

						case TabStyle.Standard:
							shrinkInfo.SizeToFit -= (tabCount * 3 + 2);

							break;
					}

					shrinkInfo.CurrentSize = tabsSize.Height;
					shrinkInfo.PrefferedSize = this.m_PreferredTabsSize.Height;

					this.ShrinkHeights(shrinkInfo);

					break;
			}

			return true;
		}
		
		/// <summary>
		/// Fit all tabs into the current size.
		/// </summary>
		/// <param name="info">Info to use</param>
		internal void ShrinkWidths(NTabShrinkInfo info)
		{
			// Number of tabs
			int tabCount = this.m_Tabs.Count;
			
			// Take a reference to the information about the titles
			NTab tab;
			
			// Calc here, so we can save some counts
			int delta = info.SizeToFit - info.CurrentSize;

			for (int i = 0; i < tabCount; i++)
			{
				// Get the tab for the i element
				tab = this.m_Tabs[i];
				int size = tab.m_Bounds.Width;
				float ratio = ((float)size) / ((float)info.CurrentSize);
                
				int change = (int)System.Math.Ceiling(ratio * delta);
				size += change;

				// Maximum is the width of a tab header with font
				size = System.Math.Min(size, tab.m_PreferredBounds.Width);

				// Minimum is 3 pixels
				size = System.Math.Max(3, size);
				tab.m_Bounds.Width = size;
			}
		}

		/// <summary>
		/// Fit all tabs into the current size.
		/// </summary>
		/// <param name="info">Info to use</param>
		internal void ShrinkHeights(NTabShrinkInfo info)
		{
			// Number of tabs
			int tabCount = this.m_Tabs.Count;

			// variables
			NTab tab;

			// Calc here, so we can save some counts
			int delta = info.SizeToFit - info.CurrentSize;
			
			for (int i = 0; i < tabCount; i++)
			{
				// Get the tab for the i element
				tab = this.m_Tabs[i];
				int size = tab.m_Bounds.Height;
				float ratio = ((float)size) / ((float)info.CurrentSize);

				int change = (int)System.Math.Ceiling(ratio * delta);
				size += change;

				// Maximum is the height of a tab header with font
				size = System.Math.Min(size, tab.m_PreferredBounds.Height);
				
				// Minimum is 3 pixels
				size = System.Math.Max(3, size);
				tab.m_Bounds.Height = size;
			}
		}

		/// <summary>
		/// Updates all tabs so their layout is consistent with
		/// the tab's info.
		/// </summary>
		internal void UpdateTabs()
		{
			NTab tab;
			int tabCount = this.m_Tabs.Count;

			for (int i = 0; i < tabCount; i++)
			{
				tab = this.m_Tabs[i];

				// Indices and first/last flags are rewritten from collection order on each call,
				// so reordering tabs requires calling this again.
				tab.m_TabIndex = i;
				tab.m_bFirst = (i == 0);
				tab.m_bLast = (i == tabCount - 1);

				tab.Update(this.m_Info);
			}
		}

        /// <summary>
        /// Gets the image rectangle to draw an image at.
        /// </summary>
        protected internal virtual System.Drawing.Rectangle GetTabImageRect(NTab tab)
        {
            if (tab.GetImage() == null)
                return System.Drawing.Rectangle.Empty;

            int y = 0;
            int x = 0;

            System.Drawing.Size imageSize = this.m_Info.ImageSize;
            System.Drawing.Rectangle bounds = tab.m_Bounds;

            bool shiftSelected = (this.m_Info.Style == TabStyle.Standard) && tab.m_bSelected;
            int padding = this.m_Info.Parent.m_iTabWidthPadding;

            switch (this.m_Info.Align)
            {
                case TabAlign.Top:
                case TabAlign.Bottom:

                    bool isTop = this.m_Info.Align == TabAlign.Top;
                    switch (this.m_Info.TextOrientation)
                    {
                        case TextOrientation.Automatic:
                        case TextOrientation.Horizontal:

                            if (bounds.Width < 22)
                                return System.Drawing.Rectangle.Empty;

                            x = bounds.Left + padding;
                            y = bounds.Top + ((bounds.Height - imageSize.Height) / 2) + (bounds.Height - imageSize.Height) % 2;

                            if (shiftSelected)
                                y = isTop ? y - this.m_Info.SelectedTabOffset :
                                            y + this.m_Info.SelectedTabOffset;
                            break;

                        case TextOrientation.Vertical90:
                        case TextOrientation.Vertical270:
                            if (bounds.Height < 22)
                                return System.Drawing.Rectangle.Empty;

                            x = bounds.Left + (bounds.Width - imageSize.Width) / 2 + (bounds.Width - imageSize.Width) % 2;

                            if (isTop)
                            {
                                y = bounds.Top + padding;
                                if (shiftSelected)
                                    y -= this.m_Info.SelectedTabOffset;
                            }
                            else
                            {
                                y = bounds.Bottom - padding - imageSize.Height;
                                if (shiftSelected)
                                    y += this.m_Info.SelectedTabOffset;
                            }

                            break;
                    }
                    break;

                case TabAlign.Left:
                case TabAlign.Right:

                    bool isLeft = this.m_Info.Align == TabAlign.Left;
                    switch (this.m_Info.TextOrientation)
                    {
                        case TextOrientation.Automatic:
                        case TextOrientation.Vertical90:
                        case TextOrientation.Vertical270:

                            if (bounds.Height < 22)
                                return System.Drawing.Rectangle.Empty;

                            x = bounds.Left + (bounds.Width  - imageSize.Width) / 2 + (bounds.Width - imageSize.Width) % 2;

                            // Left-aligned vertical tabs place the image at the bottom end and
                            // right-aligned at the top end, matching the reading direction of the
                            // rotated text.
                            if (isLeft)
                            {
                                y = bounds.Bottom - padding - imageSize.Height;
                                if (shiftSelected)
                                    x -= this.m_Info.SelectedTabOffset;
                            }
                            else
                            {
                                y = bounds.Top + padding;
                                if (shiftSelected)
                                    x += this.m_Info.SelectedTabOffset;
                            }
                            break;

                        case TextOrientation.Horizontal:
                
                            if (bounds.Width < 22)
                                return System.Drawing.Rectangle.Empty;

                            y = bounds.Top + (bounds.Height - imageSize.Height) / 2 + (bounds.Height - imageSize.Height) % 2;

                            if (isLeft)
                            {
                                x = bounds.Left + padding;
                                if (shiftSelected)
                                    x -= this.m_Info.SelectedTabOffset;
                            }
                            else
                            {
                                x = bounds.Right - padding - imageSize.Width;
                                if (shiftSelected)
                                    x += this.m_Info.SelectedTabOffset;
                            }

                            break;
                    }
                    break;
            }
            return new System.Drawing.Rectangle(x, y, imageSize.Width, imageSize.Height); 
        }

        /// <summary>
        /// Gets the text rectangle to draw the text of a tab header at.
        /// </summary>
        protected internal virtual System.Drawing.Rectangle GetTabTextRect(NTab tab)
        {
	        // Without a palette there is nothing to measure the theme against, so no text area is
	        // given.
	        if (this.m_Info.Palette == null)
		        return System.Drawing.Rectangle.Empty;

	        int y = 0;
            int x = 0;
            int width = 0;
            int height = 0;

            System.Drawing.Size textSize = tab.m_TextSize;
            System.Drawing.Rectangle bounds = tab.m_Bounds;

            bool xpTheme = this.m_Info.Palette.IsXPThemeEnabled;
            int padding = this.m_Info.Parent.m_iTabWidthPadding;

            int available;
            // Text position depends on the image rectangle already stored on the tab, so the image
            // rectangle must be computed first.
            bool hasImage = tab.m_ImageRect != System.Drawing.Rectangle.Empty;
            bool shiftSelected = (this.m_Info.Style == TabStyle.Standard) && tab.m_bSelected;
			System.Drawing.Size imageSize = hasImage ? this.m_Info.ImageSize : System.Drawing.Size.Empty;
            int imageSpacing = hasImage ? NTabStrip.c_Image_Spacing : 0;

            switch (this.m_Info.Align)
            {
                case TabAlign.Top:
                case TabAlign.Bottom:

                    bool isTop = this.m_Info.Align == TabAlign.Top;
                    switch (this.m_Info.TextOrientation)
                    {
                        case TextOrientation.Automatic:
                        case TextOrientation.Horizontal:

                            // Text width is clipped to the space left after the image, spacing and
                            // padding on both sides; it can become negative on very narrow tabs.
                            available = bounds.Width - imageSize.Width - 2 * padding - imageSpacing;
                            width = System.Math.Min(textSize.Width, available);
                            height = textSize.Height;

                            x = bounds.Left + padding + imageSize.Width + imageSpacing;
                            // Outside XP theming, the text moves one pixel right when that tab
                            // value is positive.
                            if (tab.TextShift > 0 && (!xpTheme))
                                x++;

                            y = bounds.Top + (bounds.Height - height) / 2;
                            if (shiftSelected)
                                y = isTop ? y - this.m_Info.SelectedTabOffset : 
                                            y + this.m_Info.SelectedTabOffset;
                            break;

                        case TextOrientation.Vertical90:
                        case TextOrientation.Vertical270:

                            available = bounds.Height - imageSize.Height - 2 * padding - imageSpacing;
                            // For vertical text the measured width and height swap, since the text
                            // is rotated; Vertical90 text sits two pixels further right.
                            width = textSize.Height;
                            height = System.Math.Min(textSize.Width, available);

                            x = bounds.Left + (bounds.Width - width) / 2;
                            if (this.m_Info.TextOrientation == TextOrientation.Vertical90)
                                x += 2;

                            if (isTop)
                            {
                                y = bounds.Top + padding + imageSize.Height + imageSpacing;
                                if (shiftSelected)
                                    y -= this.m_Info.SelectedTabOffset;
                      
                            }
                            else
                            {
                                y = bounds.Bottom - padding - imageSize.Height - imageSpacing - height;
                                if (shiftSelected)
                                    y += this.m_Info.SelectedTabOffset;
                            }

                            break;
                    }

                    break;

                case TabAlign.Left:
                case TabAlign.Right:

                    bool isLeft = this.m_Info.Align == TabAlign.Left;
                    switch (this.m_Info.TextOrientation)
                    {
                        case TextOrientation.Automatic:
                        case TextOrientation.Vertical90:
                        case TextOrientation.Vertical270:

                            available = bounds.Height - imageSize.Height - 2 * padding - imageSpacing;
                            width = textSize.Height;
                            height = System.Math.Min(textSize.Width, available);

                            x = bounds.Left + (bounds.Width - width) / 2;
                            if (isLeft)
                            {
                                y = bounds.Top + padding;
                                if (shiftSelected)
                                    x -= this.m_Info.SelectedTabOffset;
                            }
                            else
                            {
                                x++;

                                y = bounds.Top + padding + imageSize.Height + imageSpacing;
                                if (shiftSelected)
                                    x += this.m_Info.SelectedTabOffset;
                            }

                            break;

                        case TextOrientation.Horizontal:

                            available = bounds.Width - imageSize.Width - 2 * padding - imageSpacing;
                            width = System.Math.Min(textSize.Width, available);
                            height = textSize.Height;

                            y = bounds.Top + (bounds.Height - height) / 2;
                            if (isLeft)
                            {
                                x = bounds.Left + imageSize.Width + imageSpacing + padding;
                                if (shiftSelected)
                                    x -= this.m_Info.SelectedTabOffset;
                            }
                            else
                            {
                                x = bounds.Right - padding - imageSize.Width - imageSpacing - width;
                                if (shiftSelected)
                                    x += this.m_Info.SelectedTabOffset;
                            }

                            break;
                    }

                    break;
            }
            return new System.Drawing.Rectangle(x, y, width, height);
        }


	} 



}
