/*
 * Supplies the colours, DPI scaling, palette, culture, commands and repaint requests that titles,
 * axes, series and bars ask the chart for, mostly by passing them through to chart properties or
 * to Repaint with flags. Repaint requests from these parts are queued as flags and drawn on the
 * next invalidation. The renderer is created on first use and then kept. Designer loading runs
 * between BeginInit and EndInit, and EndInit asks for a full repaint. The persist method writes
 * the chart's parts in one fixed key order and reads them back in that order.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Runtime.Serialization;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>
	/// The chart as the ambient of its parts: colours, strings, culture, commands and repaint
	/// requests that titles, axes, series and bars ask of it.
	/// </summary>
	public partial class Chart
	{
		ChartRenderer renderer;

		/// <summary>
		/// Created on first read and reused for every later render of this chart.
		/// </summary>
		internal ChartRenderer Renderer
		{
			get {
				if (renderer == null)
					renderer = new ChartRenderer(this);
				return renderer;
			}
		}

		Color IAmbientDisplay.GetElementColor(ElementColor element)
		{
			// Element kinds without their own case use ForeColor, like titles, the legend box and
			// axes. The title background is transparent, so whatever lies behind shows through.
			switch (element) {
				case ElementColor.Background:
				case ElementColor.Base:
					return BackColor;
				case ElementColor.PlotArea:
					return PlotAreaColor;
				case ElementColor.Title:
				case ElementColor.LegendBox:
				case ElementColor.Axis:
					return ForeColor;
				case ElementColor.TitleBack:
					return Color.Transparent;
				case ElementColor.Button:
					return SystemColors.Control;
				default:
					return ForeColor;
			}
		}

		/// <summary>
		/// Scales a 96-DPI value to the screen's DPI: at 144 DPI, 10 becomes round(10 * 144 / 96) =
		/// 15. A new Graphics is made on each call to read the DPI.
		/// </summary>
		int IAmbientDisplay.LogicalToPhysical(int value)
		{
			using (Graphics g = CreateGraphics())
				return (int)Math.Round(value * g.DpiX / 96f);
		}

		void IAmbientDisplay.Repaint() { Repaint(RepaintFlags.Invalidate); }
		CultureInfo IAmbientDisplay.Culture { get { return Culture; } }
		bool IAmbientDisplay.DesignMode { get { return DesignMode; } }
		void IAmbientDisplay.UpdateScaleInfo(IGraphicsEx graphics, bool printing, Rectangle rect) { UpdateScaleInfo(graphics, printing, ref rect); }
		ICommand IAmbientDisplay.GetCommand(CommandId id) { return Commands == null ? null : Commands[(int)id]; }
		void IAmbientDisplay.ShowPropertiesDialog(object context, int page) { ShowPropertiesDialog(context, page); }
		bool IAmbientDisplay.HasExtensions { get { return extensions != null; } }

		void IAmbient.PrepareGraphics(IGraphicsEx graphics)
		{
			// The Antialiasing property picks the smoothing mode before any drawing on this
			// graphics.
			graphics.Graphics.SmoothingMode = Antialiasing ? System.Drawing.Drawing2D.SmoothingMode.AntiAlias : System.Drawing.Drawing2D.SmoothingMode.Default;
		}

		Color IAmbient.GetPaletteColor(int index)
		{
			// Color.Empty when the palette failed to load (set to null in the constructor and
			// Palette setter) or holds no colours.
			return globalPalette == null || globalPalette.Colors == null ? Color.Empty : globalPalette.GetSeriesColor(index);
		}

		void IAmbient.GetSeriesAxes(int series, out AxisX axisX, out AxisY axisY)
		{
			// An index outside the series collection gets the all-series attributes, so its axes
			// come from there. The as casts give null for an axis of another type.
			SeriesAttributes sa = GetSeriesAttributes(series);
			axisX = sa.AxisX as AxisX;
			axisY = sa.AxisY as AxisY;
		}

		void IAmbient.AfterUserChange() { Dirty = true; }
		void IAmbient.ReloadLegendBox() { Repaint(RepaintFlags.UpdateLegend | RepaintFlags.Layout); }
		AttributesBase IAmbient.GlobalAttributes { get { return globalAttributes.Attributes; } }
		bool IAmbient.RightToLeft { get { return RightToLeft == RightToLeft.Yes; } }

		ILegendItemCollection[] IAmbient.LegendBoxItems
		{
			// Legend items are gathered in this order: series, then Y axis, then X axis.
			get { return new ILegendItemCollection[] { Series, AxisY, AxisX }; }
		}

		Color IAmbient.GetDefaultSeriesColor(int series)
		{
			return ((IAmbient)this).GetPaletteColor(series);
		}

		Font IAmbient.AmbientFont { get { return Font; } }
		bool IAmbient.HasEvent { get { return AllowEvents; } }

		IData IDualData.Data { get { return Data; } }
		IDataEx IDualData.RawData { get { return dataValues; } }

		string[] IContainerX.PaletteNames { get { return paletteNames; } }

		void IAdornmentHost.DrawElement(IGraphicsEx graphics, AdornmentElement element, ref Rectangle rect)
		{
			using (Brush b = new SolidBrush(element == AdornmentElement.Background ? BackColor : ForeColor))
				graphics.Graphics.FillRectangle(b, rect);
		}

		IFrameAmbient IAdornmentHost.FrameAmbient { get { return frame as IFrameAmbient; } }
		void IAdornmentHost.SetElementInfo(AdornmentElement element, ElementColor color) { }

		void IDeserializationCallback.OnDeserialization(object sender) { }

		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Only the chart's ToString text is stored, under the key "Chart".
			info.AddValue("Chart", ToString());
		}

		void ISupportInitialize.BeginInit() { IsInitializingFromDesignerOutput = true; }
		void ISupportInitialize.EndInit() { IsInitializingFromDesignerOutput = false; Repaint(RepaintFlags.Everything); }

		void IPersistable.Serialize(bool saving, IPersistBase persist)
		{
			// The chart's own streams hold every part of its state.
			persist.FileContents = -1;
			// The same call sequence serves saving and loading, so the keys are read in the order
			// they were written. Only the saving flag differs, and on a load it clears the titles'
			// count first.
			persist.Serialize("AllSeries", globalAttributes, null, ObjFlags.None);
			persist.Serialize("Series", Series, null, ObjFlags.Collection);
			if (!saving)
				titles.ClearCount();
			persist.Serialize("Titles", Titles, null, ObjFlags.Collection | ObjFlags.TypedItems);
			persist.Serialize("AxisX", AxisX, null, ObjFlags.None);
			persist.Serialize("AxisY", AxisY, null, ObjFlags.None);
			persist.Serialize("LegendBox", legendBox, null, ObjFlags.None);
		}
	}
}
