/*
 * Read-only event data for drawing one item. The constructor stores the graphics, font, bounds,
 * index, state, sub-index and an extra integer param, and getter-only properties expose them, so a
 * handler cannot change what it was given.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DravoTec.WinForms.Internal
{
	public class DrawItemCmdEventArgs : EventArgs
	{
		private Graphics graphics;
		private int index;
		private Rectangle bounds;
		private DrawItemCmdState state;
		private int subIndex, param;
		private Font font;

		/// <summary>
		/// The font comes before the bounds rectangle in the parameter list, but the properties
		/// expose them in a different order.
		/// </summary>
		public DrawItemCmdEventArgs(Graphics g, Font font, Rectangle r, int nIndex, DrawItemCmdState nState,
			int nSubIndex, int nParam)
		{
			this.graphics = g;
			this.index = nIndex;
			this.bounds = r;
			this.state = nState;
			this.subIndex = nSubIndex;
			this.param = nParam;
			this.font = font;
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
		public Rectangle Bounds
		{
			get
			{
				return bounds;
			}
		}
		public DrawItemCmdState State
		{
			get
			{
				return state;
			}
		}
		public int SubIndex
		{
			get
			{
				return subIndex;
			}
		}
		public int Param
		{
			get
			{
				return param;
			}
		}
		public Font Font
		{
			get
			{
				return font;
			}
		}
	}
}
