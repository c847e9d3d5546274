/*
 * Holds the brushes, pens, font and spacing values used to paint one command item. DrawBackground
 * uses painterBack when it is set and brushBack otherwise. Dispose releases brushBack, both
 * separator pens and brushTextDisabled, but not painterBack, brushText or fontText.
 */
using System;
using System.Drawing;
using DravoTec.WinForms;
namespace DravoTec.WinForms.Internal
{
	#region CommandPaint
	public struct CommandPaint : IDisposable
	{
		public IPainter				painterBack;
		public Brush				brushBack;
		public Pen					penSeparatorDark;
		public Pen					penSeparatorLight;
		public Brush				brushText;
		public SolidBrush			brushTextDisabled;
		public Font					fontText;
		public int					xGapText;
		public CommandStyles		cmdStyle;
		public int					imageGap;
		/// <summary>
		/// When painterBack is null, brushBack must be non-null, because it is passed straight to
		/// FillRectangle.
		/// </summary>
		public void DrawBackground(IGraphicsEx gx, Rectangle r)
		{
			if(painterBack != null)
				painterBack.Paint(gx, r);
			else
				gx.FillRectangle(brushBack, r);
		}
		/// <summary>
		/// Each released field is set to null, so a second call skips it. Because this is a struct,
		/// the nulling affects only this copy; other copies keep their references.
		/// </summary>
		public void Dispose()
		{
			if(brushBack != null)
			{
				brushBack.Dispose();
				brushBack = null;
			}
			if(penSeparatorLight != null)
			{
				penSeparatorLight.Dispose();
				penSeparatorLight = null;
			}
			if(penSeparatorDark != null)
			{
				penSeparatorDark.Dispose();
				penSeparatorDark = null;
			}
			if(brushTextDisabled != null)
			{
				brushTextDisabled.Dispose();
				brushTextDisabled = null;
			}
		}
	}
	#endregion CommandPaint
}
