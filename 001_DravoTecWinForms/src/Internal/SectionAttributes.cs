/*
 * Holds the font, text drawer, pen and display switches used to draw one section of grid lines and
 * tick marks. ReadGridInfo passes a grid line's own tick mark and visibility to ReadLineInfo,
 * which fills the tick mark, the visibility flag, a newly created pen and the dash flag. Dispose
 * releases the font, the text drawer and the pen.
 */
using System;
using System.Drawing;
namespace DravoTec.WinForms.Internal
{
	public struct SectionAttributes : IDisposable
	{
		public Font				font;
		public DrawText			drawText;
		public Color			colorInterlaced;
		public bool				showGrid;
		public Pen				penGrid;
		public TickMark			tickMark;
		public bool				major;
		public bool				interlaced;
		public bool				dashLine;
		public void ReadGridInfo(PaintMarkBase pms, DravoTec.WinForms.GridLine gridLine, HighlightState highlightState)
		{
			ReadLineInfo(pms, gridLine, gridLine.TickMark, gridLine.Visible, highlightState);
		}
		/// <summary>
		/// penGrid comes from pms with dimming for the given highlight state. dashLine is true only
		/// when the 3D flag is off and LineControl.IsDash reports the pen as dashed.
		/// </summary>
		public void ReadLineInfo(PaintMarkBase pms, DravoTec.WinForms.Line line, TickMark tick, bool visible, HighlightState highlightState)
		{
			tickMark = tick;
			showGrid = visible;
			penGrid = pms.CreatePenWithDimming(line, highlightState);
			this.dashLine = !pms.IsFlag(AttributesFlags.Show3D) && LineControl.IsDash(this.penGrid);
		}
		#region IDisposable Members
		/// <summary>
		/// Each released field is nulled so a repeated call skips it. Because this is a struct,
		/// that holds only for this copy.
		/// </summary>
		public void Dispose()
		{
			if(this.font != null)
			{
				this.font.Dispose();
				this.font = null;
			}
			if(this.drawText != null)
			{
				this.drawText.Dispose();
				this.drawText = null;
			}
			if(this.penGrid != null)
			{
				this.penGrid.Dispose();
				this.penGrid = null;
			}
		}
		#endregion
	}
}
