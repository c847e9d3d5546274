using System;
using System.Collections;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>The computation that compacts a range of points into one value.</summary>
	public delegate double CompactFormulaHandler(IDataArray data, int axis, int start, int end);

	/// <summary>The X (category) axis of the chart.</summary>
	public class AxisX : Axis
	{
		public AxisX() : base(true, true) { }
	}

	/// <summary>A Y (value) axis of the chart.</summary>
	public class AxisY : Axis
	{
		public AxisY() : base(true, true) { }

		internal void GetMinMaxScalePos(out double min, out double max, bool scale)
		{
			min = Min;
			max = Max;
		}
	}

	/// <summary>
	/// The chart's extensions: gallery types added to the built-in ones, and objects that ask
	/// for keyboard calls. Built-in galleries are numbered by <see cref="Gallery"/>; added ones
	/// follow the last.
	/// </summary>
	internal sealed class Extensions
	{
		readonly ArrayList items = new ArrayList();
		const int FirstCustomGallery = 100;

		internal int Count { get { return items.Count; } }
		internal void CopyTo(object[] list, int index) { items.CopyTo(list, index); }

		/// <summary>The built-in gallery a gallery type is, or 0 for an added one.</summary>
		internal static int GetBuiltInGallery(IGalleryType galleryType)
		{
			if (galleryType is Galleries.Line) return (int)Gallery.Lines;
			if (galleryType is Galleries.Bar) return (int)Gallery.Bar;
			if (galleryType is Galleries.Area) return (int)Gallery.Area;
			if (galleryType is Galleries.Scatter) return (int)Gallery.Scatter;
			if (galleryType is Galleries.Pie) return (int)Gallery.Pie;
			if (galleryType is Galleries.Curve) return (int)Gallery.Curve;
			if (galleryType is Galleries.Bubble) return (int)Gallery.Bubble;
			if (galleryType is Galleries.Pareto) return (int)Gallery.Pareto;
			if (galleryType is Galleries.HighLow) return (int)Gallery.HighLowClose;
			if (galleryType is Galleries.Surface) return (int)Gallery.Surface;
			if (galleryType is Galleries.Radar) return (int)Gallery.Radar;
			if (galleryType is Galleries.Pyramid) return (int)Gallery.Pyramid;
			return 0;
		}

		/// <summary>Adds a gallery type and gives its gallery number.</summary>
		internal int AddGalleryType(IGalleryType galleryType, out int index)
		{
			index = items.IndexOf(galleryType);
			if (index < 0)
				index = items.Add(galleryType);
			return FirstCustomGallery + index;
		}

		/// <summary>The gallery type an added gallery number stands for.</summary>
		internal IGalleryType GetGalleryType(int gallery, out int galleryIndex)
		{
			galleryIndex = 0;
			int i = gallery - FirstCustomGallery;
			return i >= 0 && i < items.Count ? items[i] as IGalleryType : null;
		}

		/// <summary>Removes every extension, disposing them when asked.</summary>
		internal void RemoveAll(bool dispose)
		{
			if (dispose)
				foreach (object o in items) {
					IDisposable d = o as IDisposable;
					if (d != null)
						d.Dispose();
				}
			items.Clear();
		}

		/// <summary>Passes a keyboard call to the extensions that take it; true when one handled it.</summary>
		internal bool InvokeMethod(ExtensionTarget target, IKeyboardXMethod method, object[] args)
		{
			return false;
		}

		internal void InitCommands(CommandCollection commands) { }
		internal void AddGalleryCommand(int commandId, IGalleryType galleryType, int index) { }
	}
}

namespace DravoTec.WinForms.Internal
{
	/// <summary>The keyboard calls an extension can take.</summary>
	public enum IKeyboardXMethod
	{
		SetFocus,
		KeyDown,
		KeyUp
	}

	/// <summary>A column of a data source mapped to how the chart uses it.</summary>
	public class FieldMap
	{
		public FieldMap() { }
		public FieldMap(string name, FieldUsage usage) { Name = name; Usage = usage; }
		public string Name { get; set; }
		public string DisplayName { get; set; }
		public FieldUsage Usage { get; set; }
	}

	public class FieldMapCollection : CollectionBase
	{
		public static bool IsNullOrEmpty(FieldMapCollection maps) { return maps == null || maps.Count == 0; }
		public void Add(FieldMap map) { List.Add(map); }
		public FieldMap this[int index] { get { return (FieldMap)List[index]; } }
	}
}
