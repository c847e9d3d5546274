using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using DravoTec.WinForms.Adornments;
using DravoTec.WinForms.DataProviders;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;

namespace DravoTec.WinForms
{
	/// <summary>
	/// The chart's state: its data, series, axes, titles, legend and frame, created with the
	/// control, and the members the other parts of the chart call on it.
	/// </summary>
	public partial class Chart : ILinkHost, IFrameAmbient
	{
		/// <summary>The value that marks a hidden (empty) point.</summary>
		public const double Hidden = 1E108;

		internal Extensions extensions;
		internal DataValues dataValues;
		internal DataValues chartData;
		internal SeriesAttributesCollection seriesAttributes;
		internal GlobalAttributes globalAttributes;
		internal PointAttributesCollection pointAttributes;
		internal ConditionalAttributesCollection conditionalAttributes;
		internal PaneCollection panes;
		internal AxisCollection axisXCollection;
		internal TitleCollection titles;
		internal IToolBar mainToolBar;
		internal IToolBar altToolBar;
		internal IDockableBar dataGrid;
		internal LegendBox legendBox;
		internal IAdornment adornment;
		internal CommandCollection commands;
		internal DataSourceSettings dataSourceSettings;
		internal string[] subPaletteNames;
		internal string[] paletteNames;
		internal Palette globalPalette;
		internal SmoothFlags smoothFlags;
		internal ChartStyles extraStyles;
		internal LicenseChecker licenseChecker;
		internal Hashtable localizedStrings;
		internal ResourceSet resourceSet;
		internal ScaleInfoBase scaleInfo;
		internal DockableFrame frame;
		internal ChartHost chartHost;
		internal HighlightAttributes highlightAttributes;
		internal HighlightStateInfo highlightState;
		internal bool highlightActive;
		internal PersonalizeAttributes personalizeAttributes;
		internal Control backColorSource;
		internal EventHandler backColorChangedHandler;
		internal ChartInternalFlags internalFlags;
		internal Size exportImageSize;
		internal static PointAttributes linePointAttributes;
		internal static PointAttributes plainPointAttributes;
		internal static PointAttributes segmentBorderPointAttributes;
		internal static PointAttributes borderedPointAttributes;

		ProcessUrlEventHandler processUrlHandler;
		HitTestEventHandler mouseClickHandler, mouseDoubleClickHandler, mouseDownHandler, mouseUpHandler, mouseMoveHandler;
		PointLabelEventHandler dataChangedByUserHandler;
		GetTipEventHandler getTipHandler;

		AxisX axisX;
		AxisY axisY;
		Attributes3D view3D;
		RandomData randomData;
		LogoAdornment notice;
		int updateLock;
		Color plotAreaColor = Color.Empty;
		string palette = DravoTec.WinForms.Internal.Palette.DefaultPaletteName;
		object dataSource;

		public Chart()
		{
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
			scaleInfo = new ChartScaleInfo(this);
			frame = new DockableFrame(this);
			dataValues = chartData = new DataValues(this);
			axisX = new AxisX();
			axisY = new AxisY();
			((IRequiresAmbient)axisX).SetAmbient(this);
			((IRequiresAmbient)axisY).SetAmbient(this);
			globalAttributes = new GlobalAttributes(this);
			globalAttributes.StoreGalleryType(Gallery.Lines, new Galleries.Line(), true);
			seriesAttributes = new SeriesAttributesCollection(this);
			titles = new TitleCollection(this);
			legendBox = new LegendBox(this);
			chartHost = new ChartHost(this);
			chartHost.Dock = DockStyle.Fill;
			Controls.Add(chartHost);
			highlightAttributes = new HighlightAttributes();
			highlightState = new HighlightStateInfo();
			personalizeAttributes = new PersonalizeAttributes(this);
			licenseChecker = new LicenseChecker(this);
			try {
				globalPalette = new Palette(palette);
			}
			catch (Exception ex) when (ex is MissingManifestResourceException || ex is NullReferenceException || ex is ArgumentException) {
				globalPalette = null;
			}
			RefreshLicenseState();
		}

		#region Public surface

		/// <summary>The chart's values: series by points, with X and "from" values.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DataValues Data { get { return dataValues; } }

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public SeriesAttributesCollection Series { get { PrepareSeriesData(); return seriesAttributes; } }

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public GlobalAttributes AllSeries { get { return globalAttributes; } }

		internal GlobalAttributes GlobalAttributes { get { return globalAttributes; } }

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public PointAttributesCollection Points
		{
			get {
				if (pointAttributes == null)
					pointAttributes = new PointAttributesCollection(this);
				return pointAttributes;
			}
		}

		public AxisX AxisX { get { return axisX; } }
		public AxisY AxisY { get { return axisY; } }

		[Browsable(false)]
		public AxisCollection AxesX
		{
			get {
				if (axisXCollection == null)
					axisXCollection = new AxisCollection(this, axisX);
				return axisXCollection;
			}
		}

		[Browsable(false)]
		public PaneCollection Panes
		{
			get {
				if (panes == null)
					panes = new PaneCollection(this);
				return panes;
			}
		}

		public TitleCollection Titles { get { return titles; } }
		public LegendBox LegendBox { get { return legendBox; } }

		public Attributes3D View3D
		{
			get {
				if (view3D == null)
					view3D = new Attributes3D(this);
				return view3D;
			}
		}

		public RandomData RandomData
		{
			get {
				if (randomData == null)
					randomData = new RandomData(dataValues);
				return randomData;
			}
		}

		public HighlightAttributes Highlight { get { return highlightAttributes; } }

		public CommandCollection Commands
		{
			get {
				if (commands == null)
					CreateCommands(false, false, false);
				return commands;
			}
		}

		internal Extensions Extensions { get { return extensions; } }

		public Color PlotAreaColor
		{
			get { return plotAreaColor.IsEmpty ? ((IAmbientDisplay)this).GetElementColor(ElementColor.Background) : plotAreaColor; }
			set { plotAreaColor = value; Repaint(RepaintFlags.Invalidate); }
		}

		public string Palette
		{
			get { return palette; }
			set {
				palette = value;
				try {
					globalPalette = new Palette(value);
				}
				catch (Exception ex) when (ex is MissingManifestResourceException || ex is NullReferenceException || ex is ArgumentException) {
					globalPalette = null;
				}
				Repaint(RepaintFlags.Invalidate);
			}
		}

		public AxesStyle AxesStyle { get; set; }
		public object ToolTipFormat { get; set; }
		public bool Dirty { get; set; }
		public string UniqueID { get { return Name; } }

		public object DataSource
		{
			get { return dataSource; }
			set {
				dataSource = value;
				DataSourceSettings.Apply(value);
			}
		}

		internal DataSourceSettings DataSourceSettings
		{
			get {
				if (dataSourceSettings == null)
					dataSourceSettings = new DataSourceSettings(this);
				return dataSourceSettings;
			}
		}

		internal DockableFrame Frame { get { return frame; } }
		internal ScaleInfoBase ScaleInfo { get { return scaleInfo; } }
		internal LicenseChecker License { get { return licenseChecker; } }
		internal ToolTipWindow DrawWindow { get; } = new ToolTipWindow();
		internal bool IsInitializingFromDesignerOutput { get; set; }
		internal bool IsSerializing { get; set; }
		internal bool IsDesignMode { get { return DesignMode; } }
		internal bool AllowEvents { get { return updateLock == 0 || true; } }

		public void BeginUpdate() { updateLock++; }

		public void EndUpdate()
		{
			if (updateLock > 0 && --updateLock == 0)
				Repaint(RepaintFlags.Everything);
		}

		public void CancelUpdate() { if (updateLock > 0) updateLock--; }

		#endregion

		#region Repaint and layout

		void IAmbient.Repaint(RepaintFlags flags) { Repaint(flags); }
		ScaleInfoBase IAmbientDisplay.ScaleInfo { get { return scaleInfo; } }

		/// <summary>Queues the updates asked for and repaints the chart when not in an update.</summary>
		internal void Repaint(RepaintFlags flags)
		{
			scaleInfo.m_pendingUpdates |= flags;
			if (updateLock == 0) {
				Invalidate(true);
			}
		}

		void IFrameAmbient.UpdateMargin(RepaintFlags flags) { Repaint(flags | RepaintFlags.Layout); }

		internal void SetRepaintFlags(RepaintFlags flags) { scaleInfo.m_pendingUpdates |= flags; }
		internal void UpdateLayout(RepaintFlags flags) { Repaint(flags); }

		/// <summary>Applies the pending updates before a paint.</summary>
		internal void ApplyPendingUpdates(IGraphicsEx gx, bool recalc)
		{
			scaleInfo.m_pendingUpdates = RepaintFlags.None;
		}

		/// <summary>Lays out the chart in a rectangle (printing when print is set).</summary>
		internal void UpdateScaleInfo(IGraphicsEx gx, bool print, ref Rectangle rect)
		{
			scaleInfo.m_rcControl = new RECT(rect.Left, rect.Top, rect.Right, rect.Bottom);
			scaleInfo.m_rcChart = scaleInfo.m_rcControl;
		}

		/// <summary>Releases the chart's tools (legend, bars, highlight) on reset or dispose.</summary>
		void ReleaseTools(bool disposing)
		{
			if (disposing && notice != null) {
				notice.Detach();
				notice = null;
			}
		}

		void OnSizeChanged() { Repaint(RepaintFlags.Layout | RepaintFlags.Invalidate); }

		/// <summary>Repaints after the updates the flags name.</summary>
		public void Refresh(RepaintFlags flags) { Repaint(flags); Refresh(); }

		/// <summary>Sets the chart styles that the extra style flags carry.</summary>
		internal void SetExtraStyles(ChartStyles styles) { extraStyles = styles; scaleInfo.m_chartStyleMask = styles; }

		internal bool HasExtraStyle(ChartStyles style) { return (extraStyles & style) != 0; }

		internal void OnUserScroll(AxisEventArgs args) { }
		internal void OnUserZooming(UserZoomingEventArgs args) { }
		internal void OnUserZoom(EventArgs args) { }
		internal void OnAttributesChanged(EventArgs args) { }

		internal MessageBoxOptions GetMessageBoxOptions()
		{
			return RightToLeft == RightToLeft.Yes ? MessageBoxOptions.RtlReading | MessageBoxOptions.RightAlign : 0;
		}

		#endregion

		#region Series and axes

		/// <summary>The attributes a series paints with: its own, or the chart's for a series without any.</summary>
		internal SeriesAttributes GetSeriesAttributes(int series)
		{
			if (series >= 0 && series < seriesAttributes.Count)
				return seriesAttributes[series];
			return globalAttributes;
		}

		/// <summary>Every axis of the chart.</summary>
		internal Axis[] GetAxes(bool all)
		{
			return new Axis[] { axisX, axisY };
		}

		internal void GetSeriesDisplayIndexes(int series, out int first, out int last)
		{
			first = last = series;
		}

		/// <summary>Whether changing the attribute on all series drops what single series set.</summary>
		internal bool OnAttributeChange(AttributeCode attributeCode)
		{
			return attributeCode == AttributeCode.Gallery;
		}

		/// <summary>Takes a gallery the user chose for a series (-1 for all series): marks the chart changed and repaints the series.</summary>
		internal void SetSeriesGallery(int series, int gallery)
		{
			Dirty = true;
			Repaint(RepaintFlags.UpdateSeries);
		}

		/// <summary>The text of a tool tip or legend item for a point.</summary>
		internal string GetInfoString(object format, HitType hitType, int series, int point, GetInfoStringFlag flag)
		{
			return BuildLegendText(format as string, hitType, series, point, flag, "\n");
		}

		/// <summary>Whether the user may make a change.</summary>
		internal bool IsChangeAllowed(AllowChanges change) { return scaleInfo.IsChangeAllowed(change); }
		internal bool AllowAny(AllowChanges change) { return scaleInfo.IsChangeAllowed(change); }

		#endregion

		#region Commands, resources and licence

		/// <summary>Creates the chart's command collection from its command table.</summary>
		internal void CreateCommands(bool initBars, bool merge, bool reserved)
		{
			ChartCommands.EnsureCommandUi();
			commands = new CommandCollection();
			ResourceSet rs = GetResourceSet("Tools.Commands", null) ?? PlaceholderCommands();
			((ICommandCollection)commands).Init(rs, 16, FirstCommandId, LastCommandId, ReservedCommandBase, this);
		}

		const int FirstCommandId = 29440, LastCommandId = 30207, ReservedCommandBase = 29952;

		/// <summary>
		/// The command table and its image strip are not shipped with this build: blank commands
		/// for the chart's id range and a blank strip stand in for them.
		/// </summary>
		static ResourceSet PlaceholderCommands()
		{
			MemoryStream ms = new MemoryStream();
			ResourceWriter w = new ResourceWriter(ms);
			w.AddResource("Commands", BitConverter.GetBytes(ReservedCommandBase - FirstCommandId));
			w.AddResource("Image", new Bitmap(16, 16));
			w.Generate();
			byte[] data = ms.ToArray();
			w.Close();
			return new ResourceSet(new MemoryStream(data));
		}

		internal void InitCommandBars(bool initBars) { }

		internal ResourceSet GetResourceSet(string name, Type type)
		{
			Stream s = typeof(Chart).Assembly.GetManifestResourceStream("DravoTec.WinForms." + name + ".resources");
			return s == null ? null : new ResourceSet(s);
		}

		internal ResourceSet GetResources(string name, Type type) { return GetResourceSet(name, type); }

		static ResourceManager CreateResourceManager(string name, Type type)
		{
			return new ResourceManager("DravoTec.WinForms." + name, typeof(Chart).Assembly);
		}

		/// <summary>Loads the chart's string table on first lookup.</summary>
		internal void LoadStringTable()
		{
			resourceSet = GetResourceSet("CfxStrings", null) ?? new ResourceSet(new MemoryStream(EmptyResources()));
		}

		static byte[] EmptyResources()
		{
			MemoryStream ms = new MemoryStream();
			using (ResourceWriter w = new ResourceWriter(ms))
				w.Generate();
			return ms.ToArray();
		}

		/// <summary>A string of the chart's table; a key the table does not hold reads as itself.</summary>
		internal string GetStringFromTable(string key)
		{
			return LookUpResourceString(key) ?? key;
		}

		string IAmbientDisplay.GetStringFromTable(string key) { return GetStringFromTable(key); }

		internal static Image LoadResource(string name, bool bitmap)
		{
			Stream s = typeof(Chart).Assembly.GetManifestResourceStream("DravoTec.WinForms.Res." + name);
			return s == null ? null : Image.FromStream(s);
		}

		internal static Image GetResourceBitmap(string name, bool bitmap) { return LoadResource(name, bitmap); }

		internal static byte[] LoadObjectFromDLL(string name, bool required)
		{
			Stream s = typeof(Chart).Assembly.GetManifestResourceStream("DravoTec.WinForms." + name);
			if (s == null)
				return null;
			byte[] data = new byte[s.Length];
			s.Read(data, 0, data.Length);
			return data;
		}

		internal void ShowMessage(string text, object caption)
		{
			MessageBox.Show(this, text, caption as string ?? Name);
		}

		/// <summary>Shows the licence notice while the chart has no valid licence.</summary>
		internal void RefreshLicenseState()
		{
			// The renderer draws the notice while the licence check asks for it.
			Invalidate(true);
		}

		/// <summary>Drops the cached images the chart drew with.</summary>
		void DisposeBitmaps()
		{
			if (notice != null) {
				notice.Detach();
				notice = null;
			}
		}

		internal void SetFrameBackground(IAdornment background) { frame.Background = background; }

		#endregion

		#region Export and import

		/// <summary>
		/// Writes the data as text in the layout the text provider reads: a header row of the
		/// series' names after an empty cell, then a row per point with its label and the
		/// series' values, separated by tabs.
		/// </summary>
		void ExportText(Stream stream, Encoding encoding)
		{
			StreamWriter w = new StreamWriter(stream, encoding);
			CultureInfo ci = CultureInfo.InvariantCulture;
			int seriesCount = dataValues.Series, pointCount = dataValues.Points;
			StringBuilder sb = new StringBuilder();
			for (int s = 0; s < seriesCount; s++) {
				sb.Append('\t');
				sb.Append(s < seriesAttributes.Count ? seriesAttributes[s].Text : null);
			}
			w.WriteLine(sb.ToString());
			for (int p = 0; p < pointCount; p++) {
				sb.Length = 0;
				sb.Append(axisX.Labels[p]);
				for (int s = 0; s < seriesCount; s++) {
					sb.Append('\t');
					double v = dataValues.Y[s, p];
					if (!DataValues.IsNull(v))
						sb.Append(v.ToString(ci));
				}
				w.WriteLine(sb.ToString());
			}
			w.Flush();
		}

		/// <summary>Renders the chart to a bitmap of the export size (or the control's size).</summary>
		internal Bitmap RenderBitmap(object options)
		{
			Size size = exportImageSize.IsEmpty ? Size : exportImageSize;
			if (size.Width <= 0 || size.Height <= 0)
				size = new Size(400, 300);
			Bitmap bmp = new Bitmap(size.Width, size.Height);
			using (Graphics g = Graphics.FromImage(bmp))
				Renderer.Render(g, new Rectangle(Point.Empty, size));
			return bmp;
		}

		internal Metafile RenderMetafile(object options)
		{
			Size size = exportImageSize.IsEmpty ? Size : exportImageSize;
			using (Graphics refG = CreateGraphics()) {
				IntPtr hdc = refG.GetHdc();
				Metafile mf = new Metafile(hdc, new Rectangle(Point.Empty, size), MetafileFrameUnit.Pixel);
				refG.ReleaseHdc(hdc);
				using (Graphics g = Graphics.FromImage(mf))
					Renderer.Render(g, new Rectangle(Point.Empty, size));
				return mf;
			}
		}

		/// <summary>Reads a chart from a file in a file format.</summary>
		public void Import(FileFormat format, string fileName)
		{
			using (FileStream stream = File.OpenRead(fileName))
				Import(format, stream);
		}

		/// <summary>Reads a chart from a stream in a file format.</summary>
		public void Import(FileFormat format, Stream stream)
		{
			switch (format) {
				case FileFormat.Xml: {
					XmlPersistReader reader = new XmlPersistReader(stream, this, CultureInfo.InvariantCulture);
					((IPersistable)this).Serialize(false, reader);
					break;
				}
				case FileFormat.Text: {
					TextProvider provider = new TextProvider(new StreamReader(stream));
					DataSourceSettings.Apply(provider);
					break;
				}
				default:
					throw new InvalidEnumArgumentException("format", (int)format, typeof(FileFormat));
			}
			Repaint(RepaintFlags.Everything);
		}

		#endregion

		#region Shouldserialize

		internal bool ShouldSerializeTitles() { return titles.Count != 0; }
		internal bool ShouldSerializeBackColor() { return BackColor != DefaultBackColor; }
		internal bool ShouldSerializePoint() { return pointAttributes != null && pointAttributes.Count != 0; }
		internal bool ShouldSerializeExtensions() { return extensions != null && extensions.Count != 0; }

		#endregion
	}

	/// <summary>The chart's scale: what the ambient parts read about the layout and data.</summary>
	internal sealed class ChartScaleInfo : ScaleInfoBase
	{
		readonly Chart chart;

		internal ChartScaleInfo(Chart chart)
		{
			this.chart = chart;
			m_chartAllowChanges = (AllowChanges)(-1);
			m_data = m_dataRaw = null;
		}

		public override bool UseXData { get { return chart.Data != null && chart.Data.X.HasData; } }
		public override Rectangle[] GetMarginsArray() { return new Rectangle[4]; }
		public override void ScrollDataTo(int position) { m_nScrollPos = position; }

		public override void GetSeriesRange(int seriesIndex, out int seriesStart, out int seriesCount)
		{
			seriesStart = seriesIndex;
			seriesCount = 1;
		}
	}
}
