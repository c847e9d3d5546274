/*
 * Event data for measuring one item. The graphics, font, index and sub-index are fixed at
 * construction. ItemWidth and ItemHeight start at 0 and are the only public setters, so a handler
 * writes its measured size back here for the raiser to read.
 */
using System;
using System.Drawing;

namespace DravoTec.WinForms.Internal
{
	public sealed class MeasureItemCmdEventArgs : EventArgs
	{
		private Graphics graphics;
		private int			index;
		private int			itemWidth;
		private int			itemHeight;
		/// <summary>
		/// Internal rather than private, so code in this assembly can replace the font even though
		/// Font has no public setter.
		/// </summary>
		internal Font		fontValue;
		private int			subIndex;

		public MeasureItemCmdEventArgs(Graphics g, Font font, int nIndex, int nSubIndex)
		{
			this.graphics = g;
			this.index = nIndex;
			this.fontValue = font;
			this.subIndex = nSubIndex;
		}
		public Graphics Graphics
		{
			get
			{
				return graphics;
			}
		}
		public int Index
		{
			get
			{
				return index;
			}
		}
		public int ItemWidth
		{
			get
			{
				return itemWidth;
			}
			set
			{
				itemWidth = value;
			}
		}
		public int ItemHeight
		{
			get
			{
				return itemHeight;
			}
			set
			{
				itemHeight = value;
			}
		}
		public Font Font
		{
			get
			{
				return fontValue;
			}
		}
		public int SubIndex
		{
			get
			{
				return subIndex;
			}
		}
	}
}
