/*
 * A band of a panel bar, made of a top-docked caption button and a BandContentPanel that receives
 * the controls added at run time. Clicking a collapsed caption calls Expand, which raises
 * OnBandExpanding on the parent NPanelBar, and a handler there can cancel it. Otherwise Expand
 * collapses the bar's expanded band, marks this one expanded and lets ArrangeBands lay out the
 * bar. Height, image list and renderer come from the parent bar, so most members assume the parent
 * is an NPanelBar. RunExpandAnimation instead shifts height and location step by step between the
 * old and the new expanded band.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Threading;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls;

[DesignerAttribute(typeof(NBandDesigner))]
[ToolboxItemAttribute(false)]
public class NBand : UserControl, INImageListProvider
{
	/// <summary>
	/// Read by NPanelBar and BandCaptionButtonInfo. Expand and RunExpandAnimation flip it together
	/// with the state of the previously expanded band.
	/// </summary>
	internal BandState m_State;

	/// <summary>
	/// Created on first use, either by ContainerPanel or by the first content control added at run
	/// time.
	/// </summary>
	internal BandContentPanel m_Container;

	internal BandCaptionButton captionButton;

	internal int captionHeight;

	internal string description;

	internal HorizontalAlignment textAlign;

	public NBand()
	{
		SetStyle(ControlStyles.AllPaintingInWmPaint, value: true);
		SetStyle(ControlStyles.UserPaint, value: true);
		SetStyle(ControlStyles.DoubleBuffer, value: true);
		captionHeight = 22;
		textAlign = HorizontalAlignment.Left;
		captionButton = new BandCaptionButton();
		// Replaces the 20-pixel height set by the BandCaptionButton constructor.
		captionButton.Height = captionHeight;
		captionButton.Dock = DockStyle.Top;
		captionButton.Parent = this;
	}

	protected override void OnLoad(EventArgs e)
	{
		base.OnLoad(e);
		// The Click handler is attached only here, so a caption click does nothing before the band
		// has loaded.
		captionButton.Click += OnCaptionButtonClick;
		// Docking lays out the control at the back of the z-order first, so sending the caption
		// back keeps it above the content panel.
		captionButton.SendToBack();
	}

	protected override void OnParentChanged(EventArgs e)
	{
		base.OnParentChanged(e);
		if (!(Parent == null))
		{
			captionButton.m_Info.Measure();
		}
	}

	protected override void OnControlAdded(ControlEventArgs e)
	{
		base.OnControlAdded(e);
		// At run time every other added control is moved into the content panel, and adding it
		// there takes it out of the band's own Controls. Skipping the container stops its own
		// addition from being moved. In design mode the control stays directly on the band.
		if (e.Control != captionButton && e.Control != m_Container)
		{
			captionButton.SendToBack();
			if (!base.DesignMode)
			{
				if (m_Container == null)
				{
					m_Container = new BandContentPanel();
					base.Controls.Add(m_Container);
				}
				m_Container.Controls.Add(e.Control);
			}
		}
	}

	[BrowsableAttribute(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public ImageList ImageList
	{
		get
		{
			if (Parent == null)
			{
				return null;
			}
			return ((NPanelBar)(object)Parent).m_BandImageList;
		}
		set
		{
			// Always throws; the getter reads the parent bar's m_BandImageList.
			throw new ArgumentException("You may not set the ImageList of a NBand object directly. Use its parent PanelBar instead.");
		}
	}

	internal BandCaptionButton CaptionButton => captionButton;

	protected internal virtual void Expand()
	{
		NPanelBar nPanelBar = Parent as NPanelBar;
		if (nPanelBar == null)
		{
			return;
		}
		NBandCancelEventArgs nBandCancelEventArgs = new NBandCancelEventArgs(this);
		nPanelBar.OnBandExpanding(nBandCancelEventArgs);
		// Nothing changes when a handler of OnBandExpanding sets m_bCanceled on the args.
		if (!nBandCancelEventArgs.m_bCanceled)
		{
			NControlHelper.BeginUpdate(nPanelBar);
			NBand expandedBand = nPanelBar.GetExpandedBand();
			if (expandedBand != null)
			{
				// The old band is collapsed before this one is expanded, so ArrangeBands sees only
				// one expanded band.
				expandedBand.m_State = BandState.Collapsed;
			}
			m_State = BandState.Expanded;
			nPanelBar.ArrangeBands();
			if (expandedBand != null)
			{
				// Caption states are set after the band states because BandCaptionButtonInfo reads
				// the band state. The old caption therefore resets as a collapsed button, and the
				// new one is held Pressed.
				expandedBand.captionButton.State = InteractiveState.Default;
			}
			captionButton.State = InteractiveState.Pressed;
			NControlHelper.EndUpdate(nPanelBar, true);
			new NBandEventArgs(this);
			nPanelBar.OnBandExpanded(nBandCancelEventArgs);
		}
	}

	/// <summary>
	/// The result is the bar height minus every caption, plus this caption, minus twice m_iBorderWidth,
	/// and never below captionHeight. Every bar child must be an NBand. Example: 300 - 3*22 + 22 -
	/// 2*2 = 252.
	/// </summary>
	protected internal virtual int GetExpandHeight()
	{
		if (!(Parent is NPanelBar nPanelBar))
		{
			return 0;
		}
		int num = 0;
		int count = nPanelBar.Controls.Count;
		for (int i = 0; i < count; i++)
		{
			NBand nBand = (NBand)(object)nPanelBar.Controls[i];
			num += nBand.captionHeight;
		}
		int num2 = nPanelBar.m_iBorderWidth * 2;
		int num3 = nPanelBar.Height - num + captionHeight - num2;
		return Math.Max(captionHeight, num3);
	}

	/// <summary>
	/// With no expanded band, this expands at once and raises no expand events. Otherwise the
	/// animation runs on the UI thread, which owns the controls it moves.
	/// </summary>
	internal void ExpandWithAnimation()
	{
		NBand expandedBand = ((NPanelBar)(object)Parent).GetExpandedBand();
		if (expandedBand == null)
		{
			m_State = BandState.Expanded;
			((NPanelBar)(object)Parent).ArrangeBands();
		}
		else
		{
			// Sleep(0) gives up the rest of the thread's time slice before the animation starts.
			Thread.Sleep(0);
			RunExpandAnimation();
		}
	}

	/// <summary>
	/// Needs an expanded band in the bar; ExpandWithAnimation calls it only when one exists.
	/// </summary>
	internal void RunExpandAnimation()
	{
		NBand expandedBand = ((NPanelBar)(object)Parent).GetExpandedBand();
		// AutoScroll stays off on both content panels while their sizes change and is turned back
		// on at the end.
		ContainerPanel.AutoScroll = false;
		expandedBand.ContainerPanel.AutoScroll = false;
		int num = Parent.Controls.IndexOf(expandedBand);
		int num2 = Parent.Controls.IndexOf(this);
		// The step grows with the distance between the two bands, and is at least 5 px. Example:
		// expanded at index 0 and this at index 2 gives 5*|0-2-1| = 15 px per pass.
		int num3 = Math.Max(5, 5 * Math.Abs(num - num2 - 1));
		// Each pass moves num3 pixels from the expanded band to this one, and the last pass is cut
		// so the old band ends at captionHeight + 1. Example: height 252, caption 22 and step 15
		// reach 27 after 15 passes. The last step then becomes 4, ending at 23.
		while (expandedBand.Height > expandedBand.captionHeight + 1)
		{
			if (expandedBand.Height - num3 <= expandedBand.captionHeight + 1)
			{
				num3 = expandedBand.Height - expandedBand.captionHeight - 1;
			}
			// When this band lies below the expanded one, the bands from this one up to just after
			// the expanded band slide up by the step. Otherwise the bands after this one through
			// the expanded band slide down.
			if (num2 > num)
			{
				expandedBand.Height -= num3;
				base.Height += num3;
				for (int num4 = num2; num4 > num; num4--)
				{
					Control control = Parent.Controls[num4];
					control.Location = new Point(control.Location.X, control.Location.Y - num3);
				}
				continue;
			}
			for (int i = num2 + 1; i <= num; i++)
			{
				Control control = Parent.Controls[i];
				control.Location = new Point(control.Location.X, control.Location.Y + num3);
			}
			expandedBand.Height -= num3;
			base.Height += num3;
		}
		// The states flip only after the animation, and no expanding or expanded events are raised
		// here.
		m_State = BandState.Expanded;
		expandedBand.m_State = BandState.Collapsed;
		captionButton.Refresh();
		expandedBand.captionButton.Refresh();
		ContainerPanel.AutoScroll = true;
		expandedBand.ContainerPanel.AutoScroll = true;
		Thread.Sleep(0);
	}

	private void OnCaptionButtonClick(object sender, EventArgs e)
	{
		// Clicking an expanded band's caption does nothing; a band is collapsed only by expanding
		// another.
		if (m_State == BandState.Collapsed)
		{
			Expand();
		}
	}

	[BrowsableAttribute(false)]
	public BandContentPanel ContainerPanel
	{
		get
		{
			if (m_Container == null)
			{
				m_Container = new BandContentPanel();
				base.Controls.Add(m_Container);
			}
			return m_Container;
		}
	}

	[DescriptionAttribute("Gets or sets the description for a NBand object. The description will appear as a tooltip as the user moves the mouse over the caption of the band.")]
	[CategoryAttribute("Nevron.Band")]
	[DefaultValueAttribute(null)]
	public string Description
	{
		get
		{
			return description;
		}
		set
		{
			description = value;
		}
	}

	[DefaultValueAttribute(BandState.Collapsed)]
	[BrowsableAttribute(false)]
	public BandState State
	{
		get
		{
			return m_State;
		}
		set
		{
			if (m_State == value)
			{
				return;
			}
			switch (value)
			{
			default:
				return;
			case BandState.Expanded:
				Expand();
				return;
			case BandState.Collapsed:
			{
				NPanelBar nPanelBar = Parent as NPanelBar;
				// Collapsing expands the next band in m_Bands, or the previous one when this band
				// is the last. Example: with three bands, collapsing index 2 gives 3, which equals
				// Count, so band 1 expands. With fewer than two bands nothing happens and this
				// band keeps its state.
				if (nPanelBar.m_Bands.Count >= 2)
				{
					int num = nPanelBar.m_Bands.IndexOf(this);
					if (++num == nPanelBar.m_Bands.Count)
					{
						num -= 2;
					}
					nPanelBar.m_Bands[num].Expand();
				}
				break;
			}
			}
		}
	}

	[CategoryAttribute("Nevron.Band")]
	[DescriptionAttribute("Gets or sets the caption for the band")]
	[DefaultValueAttribute("")]
	public string Caption
	{
		get
		{
			return captionButton.Text;
		}
		set
		{
			captionButton.Text = value;
			captionButton.Refresh();
		}
	}

	[CategoryAttribute("Nevron.Band")]
	[DefaultValueAttribute(22)]
	[DescriptionAttribute("Gets or sets the height of the band caption.")]
	public int CaptionHeight
	{
		get
		{
			return captionHeight;
		}
		set
		{
			captionHeight = value;
			captionButton.Height = value;
			// Re-arranges the bar so the new caption height takes effect. This casts the parent to
			// NPanelBar.
			if (Parent != null)
			{
				((NPanelBar)(object)Parent).ArrangeBands();
			}
		}
	}

	[EditorBrowsableAttribute(EditorBrowsableState.Never)]
	[DefaultValueAttribute(typeof(DockStyle), "Top")]
	[BrowsableAttribute(false)]
	public new DockStyle Dock
	{
		get
		{
			return base.Dock;
		}
		set
		{
			// Any dock value other than Top is ignored.
			if (value == DockStyle.Top)
			{
				base.Dock = value;
			}
		}
	}

	[CategoryAttribute("Nevron.Band")]
	[EditorAttribute(typeof(BandImageIndexEditor), typeof(UITypeEditor))]
	[DefaultValueAttribute(-1)]
	[DescriptionAttribute("Image index of the icon, which will be displayed next to NBand caption.")]
	public int ImageIndex
	{
		get
		{
			return captionButton.ImageIndex;
		}
		set
		{
			captionButton.ImageIndex = value;
			captionButton.Refresh();
		}
	}

	[DefaultValueAttribute(HorizontalAlignment.Left)]
	[CategoryAttribute("Nevron.Band")]
	[DescriptionAttribute("Gets or sets the HorizontalAlignment used to draw caption image and text.")]
	public HorizontalAlignment TextAlign
	{
		get
		{
			return textAlign;
		}
		set
		{
			textAlign = value;
			captionButton.Refresh();
		}
	}

	[DescriptionAttribute("Gets or sets the size used to draw caption image.")]
	[CategoryAttribute("Nevron.Band")]
	public Size ImageSize
	{
		get
		{
			return captionButton.m_Info.m_ImageDrawSize;
		}
		set
		{
			// Each side is kept at 10 px or more. Example: (4, 20) becomes (10, 20).
			value.Width = Math.Max(10, value.Width);
			value.Height = Math.Max(10, value.Height);
			captionButton.m_Info.m_ImageDrawSize = value;
			captionButton.Refresh();
		}
	}

	[NObfuscatorVisibleAttribute(false)]
	private bool ShouldSerializeImageSize()
	{
		// The designer writes ImageSize only when it differs from 16 x 16.
		Size defaultSize = new Size(16, 16);
		return captionButton.m_Info.m_ImageDrawSize != defaultSize;
	}
}
