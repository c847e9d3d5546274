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
		/// <summary>
		/// Members carry no explicit values, so they number from zero in order: None is 0 and is
		/// the value of an unset field of this type.
		/// </summary>
		None,
		Vertical,
		Horizontal,
		ForwardDiagonal,
		BackwardDiagonal
	}

	/// <summary>
	/// Numbered from zero in declaration order, so a default-initialised value is Arch.
	/// </summary>
	public enum ImageBorderType
	{
		Arch,
		Solid,
		Rounded,
		RoundedShadow
	}

	/// <summary>
	/// Implicitly numbered: Color is 0 and None is 2, so an unset field of this type reads as
	/// Color, not None, and any value kept as a number depends on this member order.
	/// </summary>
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
}
