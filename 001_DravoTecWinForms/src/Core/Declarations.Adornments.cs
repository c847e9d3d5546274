// Types of DravoTec.WinForms.Adornments that the adornment files use.
using System;
using System.Collections;
using System.Reflection;
using System.Resources;
using System.IO;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using System.Threading;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using DravoTec.WinForms.Internal.UI;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;
using DravoTec.WinForms.Adornments;

namespace DravoTec.WinForms.Adornments
{
	/// <summary>The direction of a gradient background.</summary>
	public enum GradientType
	{
		None,
		Vertical,
		Horizontal,
		ForwardDiagonal,
		BackwardDiagonal
	}

	public enum ImageBorderType
	{
		Arch,
		Solid,
		Rounded,
		RoundedShadow
	}

	public enum SimpleBorderType
	{
		Color,
		Light,
		None,
		Raised,
		RaisedOuter,
		Dark,
		Etched,
		RaisedInner,
		Bump,
		SunkenOuter,
		Sunken,
		SunkenInner
	}


	/// <summary>Dock-area tests and background filling shared by the borders.</summary>
	internal static class k
	{
		/// <summary>True for the side areas, where a band's thickness is its width.</summary>
		internal static bool a(DockArea area) { return area == DockArea.Left || area == DockArea.Right; }

		/// <summary>True for the far areas (right and bottom).</summary>
		internal static bool b(DockArea area) { return area == DockArea.Right || area == DockArea.Bottom; }

		internal static void a(ref PaintInfo paintInfo, ref Rectangle rc, IAdornment background, Color color)
		{
			ChartUtil.DrawBackground(paintInfo.gx, ref rc, background, color);
		}
	}
}
