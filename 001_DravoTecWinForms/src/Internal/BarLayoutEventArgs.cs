//--------------------------------------------------------------------------
using System;
using System.Drawing;
//--------------------------------------------------------------------------
namespace DravoTec.WinForms.Internal
{
	//--------------------------------------------------------------------------
	public sealed class BarBestSize
	{
		public Size						size;
		public Size						sizeAvail;
		public DravoTec.WinForms.DockArea				nDockPos;
		public DravoTec.WinForms.DockArea			nCurrDockPos;
		public Rectangle				rTotal;
		public IGraphicsEx				graphics;
		public bool						printing;
	}
	//--------------------------------------------------------------------------
	public sealed class BarLayoutEventArgs : EventArgs
	{
		public IAdornment				m_adornment;
		public IAdornmentHost			m_host;
		public Rectangle				m_rect;
		public Rectangle				m_rectBack;
		public Rectangle				m_rectFull;
		public Rectangle				m_rectDraw;
		public IGraphicsEx				m_gx;
		public Rectangle				m_rectLastBar;
		public Rectangle				m_rectLastBarClient;
		public bool						m_bCalcDraw;
		public bool						m_bFixDraw;
		public LayoutFlag				m_flags;
		/// <summary>
		/// All three rectangles start at r; m_bFixDraw and m_bCalcDraw start true so that
		/// ApplyLayout re-runs layout unless a handler clears them.
		/// </summary>
		public BarLayoutEventArgs(IAdornment adornment, IAdornmentHost host, ref Rectangle r, IGraphicsEx gx, LayoutFlag flags)
		{
			m_adornment = adornment;
			m_host = host;
			m_rectDraw = r;
			m_rect = r;
			m_rectFull = r;
			m_gx = gx;
			m_bFixDraw = true;
			m_bCalcDraw = true;
			m_flags = flags;
		}
		/// <summary>
		/// Once this runs, the current rect becomes the draw rect and no longer needs computing. If
		/// fixing is still requested, the adornment lays out again with rSaved passed as the second
		/// rectangle so m_rect keeps its own value.
		/// </summary>
		internal void ApplyLayout()
		{
			m_rectDraw = m_rect;
			m_bCalcDraw = false;
			if(m_bFixDraw)
			{
				if(m_adornment != null)
				{
					Rectangle rSaved = m_rect;
					m_adornment.RecalcLayout(AdornmentItem.None, ref m_rect, ref rSaved, 1);
				}
			}
		}
	}
	//--------------------------------------------------------------------------
}
