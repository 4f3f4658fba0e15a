/*
 * Draws the frame around an NTabControl's client area, choosing the border look from the palette's
 * tab style and 3D style. The constructor stores the control in m_Parent, and both
 * ParentBorderRect and DrawParentBorder cast it back to NTabControl to get the rectangle to frame.
 */
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	//************************************************************************
	/// <summary>
	/// Renderer for NTabControl.
	/// </summary>
	//************************************************************************
	public class NTabControlRenderer : NTabStripRenderer
	{
		#region Constructors

		public NTabControlRenderer(NTabControl tab)
		{
			m_Parent = tab;
		}

		#endregion
		
		#region QA Only

		public Rectangle ParentBorderRect
		{
			get
			{
				return (m_Parent as NTabControl).GetClientRectangle();
			}
		}


		#endregion



		
		// Renders the border around the parent
		//---------------------------------------------------------------------
		protected internal override void DrawParentBorder(Graphics g)
		{
			NTabControl tabControl = m_Parent as NTabControl;

			Rectangle borderRect =  tabControl.GetClientRectangle();

			// Clipping to the control's client area keeps the border from being painted outside
			// the control.
			g.SetClip(tabControl.ClientRectangle);


			if(m_Palette.Style == TabStyle.Standard)
			{
				// Draws a plain outline in the active border color instead of the raised 3D
				// border.
				if(m_Palette.UseNet2Border)
				{
					m_Pen.Color = m_Palette.m_ColorTable.ActiveBorder.Color;

					g.DrawRectangle(m_Pen, borderRect);
				}
				else
				{
					NUIRenderer.DrawBorder3D(g, borderRect, BorderStyle3D.Raised, 
						m_Palette.m_ColorTable.m_Control.Color, 
						m_Palette.m_ColorTable.ActiveBorder.Color);
				}

			}
			else
			{
				// Flat is the default, so any Style3D value other than Light3D is drawn flat.
				BorderStyle3D style3D = BorderStyle3D.Flat;

				switch( m_Palette.Style3D	 )
				{
					case Style3D.Flat :
						style3D = BorderStyle3D.Flat;
						break;

					case Style3D.Light3D :
						style3D = BorderStyle3D.RaisedOuter;
						break;
				}

				NUIRenderer.DrawBorder3D(g, borderRect, style3D, 
					m_Palette.m_ColorTable.m_Control.Color, 
					m_Palette.m_ColorTable.ActiveBorder.Color);
			}
		}
	}
}
