/*
 * Prints, previews and sets up pages for a chart through a System.Drawing.Printing PrintDocument.
 * Reset builds a document on demand from the stored orientation and margins and hooks the begin,
 * page and end print events. Print, PrintDialog and PrintPreview each call Reset, run the job,
 * then dispose and null the document so the next job starts from the current settings.
 * OnBeginPrint saves chart styles and axis scroll positions and sets scale info, OnPrintPage lays
 * out once and scrolls the X axis one step per page, and OnEndPrint restores what OnBeginPrint
 * saved.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Printing;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <include file='DravoTec.WinForms.doc.xml' path='//Class[@name="Printer"]/*' />

	public class Printer: IPersistable, IRequiresAmbient, IDisposable
	{
		/// <summary>
		/// Both refer to the same chart object, assigned together by the internal constructor or by
		/// SetAmbient.
		/// </summary>
		Chart					m_chart;
		IAmbient				m_ambient;

		bool					m_fForceColors;
		bool					m_fUsePrinterResolution;
		bool					m_fDrawBackground;
		bool					m_compress;

		PageOrientation			m_Orientation;
		PrintMargins			m_Margins;

		/// <summary>
		/// Returned by BeginPaint on the first printed page; DoPaint uses the first on every page
		/// and EndPaint gets the second in OnEndPrint.
		/// </summary>
		LayoutFlag				m_lfIgnorePlotChanged;
		LayoutFlag				m_lfImageOldDirty;

		ChartStyles				m_ChartStylesOld;
		/// <summary>
		/// Scroll positions of the non-null axes in GetAxes order, restored by position in
		/// OnEndPrint.
		/// </summary>
		int						[]m_aScrolls;
		int						m_nFromPage;
		int						m_nToPage;
		PrintDocument			m_PrintDocument;
		int						m_nCurrentPage;
		/// <summary>
		/// True from OnBeginPrint until the first OnPrintPage has done the layout and clamped the
		/// page range.
		/// </summary>
		bool					m_fRepaint;
		/// <summary>
		/// When set, one page is printed at the chart's current scroll position instead of stepping
		/// through scroll pages.
		/// </summary>
		bool					m_fPrintEntireChart;

		/// <summary>
		/// Initializes a new instance of the <see cref='Printer'/> class.
		/// </summary>

		public Printer()
		{
			m_Margins = new PrintMargins(50, 50, 50, 50);
		}

		internal Printer(Chart chart)
			: this()
		{
			m_chart = chart;
			m_ambient = chart;
		}

		void IDisposable.Dispose()
		{
			if (m_PrintDocument != null)
				m_PrintDocument.Dispose();
		}

		void IRequiresAmbient.SetAmbient(IAmbient ambient)
		{
			m_ambient = ambient;
			// The cast throws InvalidCastException when the ambient is not a Chart.
			m_chart = (Chart)ambient;
		}

		/// <summary>
		/// The same calls read or write depending on the persist base, so each ref field is updated
		/// when reading.
		/// </summary>
		void IPersistable.Serialize(bool fWriting, IPersistBase persistBase)
		{
			persistBase.Serialize("ForceColors", ref m_fForceColors, false);
			persistBase.Serialize("UsePrinterResolution", ref m_fUsePrinterResolution, false);
			persistBase.Serialize("Compress", ref m_compress, false);

			m_Orientation = (PageOrientation)persistBase.Serialize("Orientation",
				(Enum)m_Orientation, (Enum)PageOrientation.Default);

			m_Margins = (PrintMargins)persistBase.Serialize( "Margins", m_Margins, "MyMargins", ObjFlags.ValueOnly );
			persistBase.Serialize("DrawBackground", ref m_fDrawBackground, false);
		}

		void Reset()
		{
			// An existing document is kept as is, so orientation and margins apply only when a new
			// document is built.
			if (m_PrintDocument != null)
				return;

			m_PrintDocument = new PrintDocument();

			if (m_chart.ShouldSerializeTitles() && m_chart.Titles[0] != null)
				m_PrintDocument.DocumentName = m_chart.Titles[0].Text;
			else
				m_PrintDocument.DocumentName = m_ambient.GetStringFromTable("Chart");

			// Default leaves the printer's own orientation untouched.
			if (m_Orientation != PageOrientation.Default)
				m_PrintDocument.DefaultPageSettings.Landscape = m_Orientation == PageOrientation.Landscape;
			if (m_Margins != null)
				m_PrintDocument.DefaultPageSettings.Margins = m_Margins;

			m_PrintDocument.BeginPrint += new PrintEventHandler( this.OnBeginPrint );
			m_PrintDocument.EndPrint += new PrintEventHandler( this.OnEndPrint );
			m_PrintDocument.PrintPage += new PrintPageEventHandler(this.OnPrintPage);

			// Cleared so a single-page choice from an earlier job does not carry over.
			m_fPrintEntireChart = false;
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="Document"]/*' />
		/// <summary>
		/// Gets or sets the <see cref="Printer"/>'s <see cref="PrintDocument"/>
		/// </summary>
		public PrintDocument Document
		{
			get
			{
				if (m_PrintDocument == null)
					Reset();
				return m_PrintDocument;
			}
			set
			{
				if (m_PrintDocument != null)
					m_PrintDocument.Dispose();

				m_PrintDocument = value;
			}
		}
		/// <include file='DravoTec.WinForms.doc.xml' path='//Method[@name="Print[Default]"]/*' />
		public void Print()
		{
			// Zeros become FromPage 0 and ToPage 0; OnBeginPrint raises FromPage to 1 and
			// OnPrintPage raises ToPage to the scroll page count, so every page prints.
			Print(0, 0);
		}
		
		/// <include file='DravoTec.WinForms.doc.xml' path='//Method[@name="Print[int,int]"]/*' />
		public void Print(int fromPage, int toPage)
		{
			Reset();
			// Only -1 for both selects single-page mode; any other negative value leaves that
			// printer setting unchanged.
			if (fromPage == -1 && toPage == -1)
				m_fPrintEntireChart = true;
			else
			{
				if (fromPage >= 0)
					m_PrintDocument.PrinterSettings.FromPage = fromPage;
				if (toPage >= 0)
					m_PrintDocument.PrinterSettings.ToPage = toPage;
			}
			m_PrintDocument.Print();

			// Disposed and nulled so the next call rebuilds the document from the current
			// settings.
			m_PrintDocument.Dispose();
			m_PrintDocument = null;
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Method[@name="PrintDialog[Default]"]/*' />
		public DialogResult PrintDialog()
		{
			return PrintDialog(false);
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Method[@name="PrintDialog[bool]"]/*' />
		public DialogResult PrintDialog(bool fromTo)
		{
			Reset();
			PrintDialog dlg = new PrintDialog();
			dlg.Document = m_PrintDocument;
			dlg.AllowSomePages = fromTo;
			dlg.AllowSelection = true;
			DialogResult dr = dlg.ShowDialog();
			if (dr == DialogResult.OK)
			{
				m_PrintDocument = dlg.Document;
				// The dialog's Selection range maps to single-page mode.
				m_fPrintEntireChart = dlg.PrinterSettings.PrintRange == PrintRange.Selection;
				m_PrintDocument.Print();
			}
			dlg.Dispose();

			// Runs whether or not the user confirmed, so each call ends with no document.
			m_PrintDocument.Dispose();
			m_PrintDocument = null;
			return dr;
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Method[@name="PrintPreview"]/*' />
		public DialogResult PrintPreview()
		{
			Reset();
			DialogResult dr;
			PrintPreviewDialog dlg = new PrintPreviewDialog();
			dlg.Document = m_PrintDocument;
			dr = dlg.ShowDialog();
			dlg.Dispose();

			m_PrintDocument.Dispose();
			m_PrintDocument = null;
			return dr;
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Method[@name="PageSetup"]/*' />
		public DialogResult PageSetup()
		{
			// Works on a separate PageSettings; margins and orientation are stored only on OK and
			// take effect at the next Reset.
			DialogResult dr = default(DialogResult);
			PageSetupDialog dlg = new PageSetupDialog();
			PageSettings ps = new PageSettings();
			if (m_Margins != null)
				ps.Margins = m_Margins;
			if (m_Orientation != PageOrientation.Default)
				ps.Landscape = m_Orientation == PageOrientation.Landscape;
			dlg.PageSettings = ps;
			dlg.AllowPaper = false;
			dlg.AllowPrinter = false;
			dr = dlg.ShowDialog();
			if (dr == DialogResult.OK)
			{
				m_Margins = new PrintMargins(ps.Margins);
				m_Orientation = ps.Landscape ? PageOrientation.Landscape : PageOrientation.Portrait;
			}
			return dr;
		}

		void OnBeginPrint(object sender, PrintEventArgs e)
		{
			m_chart.BeginUpdate(); // be sure to do this FIRST
			// Paired with the increment in OnEndPrint, so layout handling is changed only for the
			// length of the job.
			m_chart.Frame.IgnoreLayout--;
			if (m_fPrintEntireChart)
				m_nToPage = m_nFromPage = 1;
			else
			{
				m_nFromPage = m_PrintDocument.PrinterSettings.FromPage;
				m_nToPage = m_PrintDocument.PrinterSettings.ToPage;
				if (m_nFromPage <= 0)
					m_nFromPage = 1;
			}
			m_ChartStylesOld = m_chart.ExtraStyle;
			Axis [] aAxes = m_chart.GetAxes(true);
			m_aScrolls = new int [aAxes.Length];
			int i = 0;
			foreach (Axis axis in aAxes)
				if (axis != null)
					m_aScrolls[i++] = axis.ScrollPosition;
			// Compress clears Monochrome first, then the next test sets it again when the printer
			// has no color and ForceColors is off.
			if (m_compress)
				m_chart.ExtraStyle &= ~ChartStyles.Monochrome;
			if (!m_PrintDocument.PrinterSettings.SupportsColor && !m_fForceColors)
				m_chart.ExtraStyle |= ChartStyles.Monochrome;
			ScaleInfoBase si = m_ambient.ScaleInfo;
			if (m_fUsePrinterResolution)
			{
				// OnPrintPage scales margin bounds by these values divided by 100; OnEndPrint sets
				// them back to 0.
				si.m_nLogX = (short)m_PrintDocument.DefaultPageSettings.PrinterResolution.X;
				si.m_nLogY = (short)m_PrintDocument.DefaultPageSettings.PrinterResolution.Y;
			}
			else
			{
				si.m_nLogX = 0;
				si.m_nLogY = 0;
			}
			m_fRepaint = true;
		}

		void OnEndPrint(object sender, PrintEventArgs e)
		{
			ScaleInfoBase si = m_ambient.ScaleInfo;
			si.m_nLogX = 0;
			si.m_nLogY = 0;
			m_chart.ExtraStyle = m_ChartStylesOld;
			Axis [] aAxes = m_chart.GetAxes(true);
			int i = 0;
			foreach (Axis axis in aAxes)
				if (axis != null)
					axis.ScrollPosition = m_aScrolls[i++];
			m_chart.Frame.EndPaint(null, m_lfImageOldDirty);
			m_chart.Frame.IgnoreLayout++;
			m_chart.CancelUpdate();
		}

		void OnPrintPage(object sender, PrintPageEventArgs e)
		{
			// Margin bounds are in hundredths of an inch; with printer resolution each value is
			// scaled to pixels, e.g. X 50 at 600 gives MulDiv(50, 600, 100) = 300.
			Rectangle rc = e.MarginBounds;
			ScaleInfoBase si = m_ambient.ScaleInfo;

			if (m_fUsePrinterResolution)
			{
				e.Graphics.PageUnit = GraphicsUnit.Pixel;
				Rectangle rcMargins = rc;
				rc.X = ChartUtil.MulDiv(rcMargins.X, si.m_nLogX, 100);
				rc.Width = ChartUtil.MulDiv(rcMargins.Width, si.m_nLogX, 100);
				rc.Y = ChartUtil.MulDiv(rcMargins.Y, si.m_nLogY, 100);
				rc.Height = ChartUtil.MulDiv(rcMargins.Height, si.m_nLogY, 100);
			}
			IGraphicsEx gr = new GraphicsEx(e.Graphics);
			PaintBar pb = PaintBar.Printing | PaintBar.NoBuffer;
			if (m_fDrawBackground)
				pb |= PaintBar.Background | PaintBar.Border;

			if (m_fRepaint)
			{
				m_fRepaint = false;
				// Layout and BeginPaint run only on the first page of a job.
				m_chart.UpdateLayout(RepaintFlags.All);
				m_chart.Frame.BeginPaint(gr, ref rc, pb, out m_lfIgnorePlotChanged, out m_lfImageOldDirty);

				int nScrollCount = 0;
				if (si.m_nNumMark != 0)
					nScrollCount = (m_chart.AxisX.ScrollSize + si.m_nNumMark - 1) / si.m_nNumMark + 1;
				// A ToPage of 0 or beyond the count becomes the count, and FromPage is then kept
				// no higher than ToPage.
				if (m_nToPage <= 0 || m_nToPage > nScrollCount)
					m_nToPage = nScrollCount;
				if (m_nFromPage > m_nToPage)
					m_nFromPage = m_nToPage;
				m_nCurrentPage = m_nFromPage;
			}

			if (!m_fPrintEntireChart)
			{
				//
				//	Always start on a scroll boundary
				//
				m_chart.AxisX.ScrollPosition = (int)((m_nCurrentPage - 1) * si.m_nNumMark / Math.Abs(m_chart.AxisX.MinorStep));
			}
			m_chart.Frame.DoPaint(gr, ref rc, pb, m_lfIgnorePlotChanged);
			++m_nCurrentPage;
			// The page counter has already moved on, so printing stops once it passes ToPage.
			e.HasMorePages = m_nCurrentPage <= m_nToPage;
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="ForceColors"]/*' />
		public bool ForceColors
		{
			get
			{
				return m_fForceColors;
			}
			set
			{
				m_fForceColors = value;
			}
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="Compress"]/*' />
		public bool Compress
		{
			get
			{
				return m_compress;
			}
			set
			{
				m_compress = value;
			}
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="UsePrinterResolution"]/*' />
		public bool UsePrinterResolution
		{
			get
			{
				return m_fUsePrinterResolution;
			}
			set
			{
				m_fUsePrinterResolution = value;
			}
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="Orientation"]/*' />
		public PageOrientation Orientation
		{
			get
			{
				return m_Orientation;
			}
			set
			{
				m_Orientation = value;
			}
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="Margins"]/*' />
		public Margins Margins
		{
			get
			{
				return m_Margins;
			}
			set
			{
				// Stores a new PrintMargins built from the value, while the getter returns the
				// stored instance itself.
				m_Margins = new PrintMargins(value);
			}
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="DrawBackground"]/*' />
		public bool DrawBackground
		{
			get
			{
				return m_fDrawBackground;
			}
			set
			{
				m_fDrawBackground = value;
			}
		}

		/// <include file='DravoTec.WinForms.doc.xml' path='//Property[@name="CurrentPage"]/*' />
		public int CurrentPage
		{
			get
			{
				// After each printed page this holds the number of the next page to print.
				return m_nCurrentPage;
			}
		}
	}
}
