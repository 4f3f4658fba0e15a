/*
 * Draws a non-selectable gap between tabs. The constructor makes the separator measure and paint
 * itself, OnMeasure gives it a fixed 10-pixel extent along the strip and the strip's tab height
 * across it, and OnPaint draws an etched groove unless the style is Space. Changing Style repaints
 * only the separator's own bounds on the parent strip.
 */
using System.Drawing;

namespace Nevron.UI.WinForm.Controls;
public class NTabSeparator : NTab
{
    #region Fields
    internal SeparatorStyle m_Style;
    #endregion

    #region Constructors
    public NTabSeparator()
    {
        this.m_bOwnPaint = true;
        this.m_bOwnMetrics = true;
        this.m_bCanSelect = false;
        this.m_Style = SeparatorStyle.Space;
    }
    #endregion

    #region Methods
    protected internal override void OnMeasure(NMeasureStringInfo info)
    {
        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                // On horizontal strips the separator is 10 pixels wide and one tab high; the
                // Left/Right case swaps the two so the 10 pixels run down the strip.
                this.m_Bounds.Size = new Size(10, this.m_Info.Height);
                break;

            case TabAlign.Left:
            case TabAlign.Right:
                this.m_Bounds.Size = new Size(this.m_Info.Height, 10);
                break;

            default:
                return;
        }
    }
    protected internal override void OnPaint(System.Drawing.Graphics g)
    {
        // Space style leaves the gap blank, and without a parent there is no palette to take
        // colors from.
        if(this.m_Info.Parent == null || this.m_Style == SeparatorStyle.Space )
            return;

        NPalette palette = this.m_Info.Parent.Palette;

        if( palette == null ) return;  

        switch (this.m_Info.Align)
        {
            case TabAlign.Top:
            case TabAlign.Bottom:
                // A dark line with a light line one pixel over and down reads as an engraved
                // groove; for a separator at Left 100 the lines fall at x 105 and 106, inset 3 to
                // 4 pixels from top and bottom.
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.Dark;
                g.DrawLine(NUIRenderer.SharedPen, m_Bounds.Left + 5, m_Bounds.Top + 3, m_Bounds.Left + 5, m_Bounds.Bottom - 4);
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.LightLight;
                g.DrawLine(NUIRenderer.SharedPen, m_Bounds.Left + 6, m_Bounds.Top + 4, m_Bounds.Left + 6, m_Bounds.Bottom - 3);
                break;
            case TabAlign.Left:
            case TabAlign.Right:
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.Dark;
                g.DrawLine(NUIRenderer.SharedPen, m_Bounds.Left + 3, m_Bounds.Top + 5, m_Bounds.Right - 4, m_Bounds.Top + 5);
                NUIRenderer.SharedPen.Color = palette.m_ColorTable.m_Control.LightLight;
                g.DrawLine(NUIRenderer.SharedPen, m_Bounds.Left + 4, m_Bounds.Top + 6, m_Bounds.Right - 3, m_Bounds.Top + 6);
                break;
            default:
                return;
        }

    }
    #endregion

    #region Properties
    public SeparatorStyle Style 
    { 
        get 
        { 
            return this.m_Style; 
        } 
        set 
        {
            // Equal values skip the repaint, and invalidation happens only once the separator
            // belongs to a strip.
            if(this.m_Style == value)
                return;
            this.m_Style = value;
            if(this.m_Info.Parent != null)
                this.m_Info.Parent.Invalidate(this.m_Bounds);
        } 
    }
    #endregion
}
