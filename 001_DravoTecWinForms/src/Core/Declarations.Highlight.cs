// Types of DravoTec.WinForms.Internal.Highlight that the highlight files use.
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

namespace DravoTec.WinForms.Internal.Highlight
{
	public enum HighlightEvent
	{
		Url
	}

	public delegate void HighlightEventHandler(object sender, HighlightEventArgs e);

	/// <summary>
	/// Bit flags that combine with |. None is zero, so test for it with == rather than by masking,
	/// since (mode &amp; None) is zero for every mode.
	/// </summary>
	[Flags]
	public enum HighlightModes
	{
		Immediate = 0x1,
		GlobalChange = 0x2,
		Transition = 0x4,
		On = 0x8,
		None = 0
	}

	/// <summary>
	/// Single-bit members that combine into masks, e.g. Series | SeriesPoint is 0x12. Each value is
	/// given explicitly, so None is zero wherever it is listed.
	/// </summary>
	[Flags]
	public enum HighlightType
	{
		Pane = 0x1,
		Series = 0x2,
		CustomGridLine = 0x4,
		Point = 0x8,
		SeriesPoint = 0x10,
		Attributes = 0x20,
		None = 0,
		Axis = 0x40,
		AxisValue = 0x80,
		AxisSection = 0x100,
		AxisSectionText = 0x200
	}

	/// <summary>
	/// No, Yes and Unknown are separate bits. A default value of zero matches none of them, and a
	/// mask can hold Yes and No at once, so callers test the one bit they need.
	/// </summary>
	[Flags]
	public enum Highlightable
	{
		No = 0x1,
		Yes = 0x2,
		Unknown = 0x4
	}

	/// <summary>
	/// Each mouse method takes the IHighlightSource the event came from. The GetState and
	/// CanHighlight pair appears again on IHighlightResolver, which the manager exposes through
	/// Resolver.
	/// </summary>
	public interface IHighlightManager
	{
		void HighlightItem(object sender, HighlightEventArgs args);
		void OnMouseMove(int x, int y, IHighlightSource source);
		void OnMouseHover(object sender, IHighlightSource source);
		void OnMouseLeave(IHighlightSource source);
		void OnMouseEnter(IHighlightSource source);
		IHighlightResolver Resolver { get; }
		HighlightState GetState(HighlightType type, object item);
		Highlightable CanHighlight(HighlightType type, object item);
		HighlightModes Mode { get; }
		void ApplyHighlight(AttributesBase target);
		void Ignore(IHighlightSource source);
		IUIObject GetUIObject(HighlightEventArgs args);
		int Lock(int delta);
		void GenerateEvent(HighlightEvent highlightEvent, IUIObject uiObject);
		event HighlightEventHandler Highlighted;
		void ShowHighlightedObject(IHitTestElement element, MouseButtons button);
		void ClearHighlight(object sender);
		bool Enabled { get; set; }
	}

	public interface IHighlightObject
	{
		bool IsHighlight(Chart sender, object contextData, HighlightEventArgs args);
	}

	public interface IHighlightResolver
	{
		HighlightState GetState(HighlightType itemType, object item);
		Highlightable CanHighlight(HighlightType itemType, object item);
		bool OnKey(bool down, KeyEventArgs e);
		HighlightingEventArgs GetHighlightingEventArgs();
	}

	public interface IHighlightSource
	{
		bool IsHighlight(Chart chart, Point p, HighlightEventArgs eDataPoint);
		void ResetMouse();
	}
}
