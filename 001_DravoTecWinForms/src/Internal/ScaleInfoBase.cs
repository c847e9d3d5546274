/*
 * An abstract base that keeps a chart's scale state in public fields: series and point ranges,
 * pixel limits, 3D settings, log values, and style and flag masks. It adds helpers that test those
 * masks and convert logical sizes to screen or printer pixels. The screen DPI is measured once, by
 * the first constructor, into a static field that every instance and the static LogicalToScreen
 * share. Subclasses supply UseXData, the margins array, scrolling and series ranges. RECT stores
 * four edges and converts implicitly to Rectangle; its Inflate/DeflateRectangle methods read the
 * same four fields as side thicknesses.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows;
namespace DravoTec.WinForms.Internal
{
	//--------------------------------------------------------------------------
	public abstract class ScaleInfoBase
	{
		public int					m_visibleSeriesCount;
		public int					m_seriesCount;
		public int					m_pointCount;
		public bool					m_multiStacked;
		public short				m_ySign;
		public short				m_xSign;
		public RECT					m_rcControl;
		public RECT					m_rcChart;
		public int					m_zDesp;	// additional z-depth for some bar charts
		public bool					m_bHorizontal;
		public int					m_nDepth;
		public int					m_nSideBySide;
		public PaneScaleInfo[]		m_paneInfo;	// [YAxes]
		public short				m_nRemainder;
		public int					m_nScrollPos;
		public int					m_nNumMark;
		public bool					m_bUseXData;	// decided by the returned value of UseXData method
		public int					m_firstSeries;
		public int					m_lastSeries;
		public short				m_seriesSign;
		public int					m_firstPoint;
		public int					m_lastPoint;
		public short				m_pointSign;
		public short                m_x3DSig;
		public short				m_zSig;
		public bool					m_rotatedView;
		public IEngine3D			m_engine3D;
		public short				m_nLogX;
		public short				m_nLogY;
		public GalleryProp			m_dwTypeProp;
		public IData				m_data;		// these pointers are copies from IChart, do not free them...
		public IData				m_dataRaw;	// these pointers are copies from IChart, do not free them...
		public UsedMargins			m_usedMargins;
		public ScaleFlags			m_flags;
		public RepaintFlags			m_pendingUpdates;
		public int					m_minYPix;
		public int					m_maxYPix;
		public int					m_minXPix;
		public int					m_maxXPix;
		public int					m_zMax;		// tridimensional
		public int					m_xyDist;	// distance between tickmarks
		public int					m_xWall;
		public int					m_zWall;
		public DravoTec.WinForms.AllowChanges		m_chartAllowChanges;
		public AttributesFlags		m_attributesFlags;
		public DravoTec.WinForms.ChartStyles			m_chartStyleMask;
		/// <summary>
		/// Stays 0 until the first instance is built, then holds the horizontal DPI reported by a
		/// label's Graphics.
		/// </summary>
		private static int			s_screenDpi;
		public int					m_wallWidth;

		public abstract bool UseXData { get; }

		public abstract Rectangle[] GetMarginsArray();
		public abstract void ScrollDataTo(int position);
		public abstract void GetSeriesRange(int seriesIndex, out int seriesStart, out int seriesCount);

		public static int ScreenDpi
		{
			get
			{
				return s_screenDpi;
			}
		}
		/// <summary>
		/// Returns n unchanged when the DPI is still 0 or equals 96. Otherwise it scales with
		/// integer math, which truncates: n = 10 at 120 DPI gives 1200 / 96 = 12, not 12.5.
		/// </summary>
		public static int LogicalToScreen(int n)
		{
			if(ScreenDpi == 0)
				return n;
			if(ScreenDpi == 96)
				return n;
			return n * ScreenDpi / 96;
		}
		/// <summary>
		/// Makes a temporary Label only to get a Graphics for reading DpiX, then disposes both.
		/// Runs only while the static DPI is still 0.
		/// </summary>
		protected ScaleInfoBase()
		{
			if(s_screenDpi == 0)
			{
				System.Windows.Forms.Control control = new System.Windows.Forms.Label();
				Graphics g = control.CreateGraphics();
				if(g != null)
					s_screenDpi = (int)g.DpiX;
				g.Dispose();
				control.Dispose();
			}
		}
		#region Chart attributes
		/// <summary>
		/// True when any bit of flag is set, so passing a combined mask tests for any of its bits
		/// rather than all of them.
		/// </summary>
		public bool IsFlag(AttributesFlags flag)
		{
			return(m_attributesFlags & flag) != 0;
		}
		public bool IsStyle(DravoTec.WinForms.ChartStyles style)
		{
			return(m_chartStyleMask & style) != 0;
		}
		public bool IsChangeAllowed(DravoTec.WinForms.AllowChanges chartStyle)
		{
			return(m_chartAllowChanges & chartStyle) != 0;
		}
		#endregion
		#region Logical pixels to physical pixels
		/// <summary>
		/// Scales only when printing with a non-zero m_nLogX, and otherwise returns n unchanged.
		/// For example, n = 10, m_nLogX = 600 and ScreenDpi = 96 give 6000 / 96 = 62, truncated.
		/// </summary>
		public int LogicalToPhysical(int n)
		{
			if(IsPrinting)
			{
				if(m_nLogX != 0)
				{
					long l = n * m_nLogX;
					return (int)(l / ScreenDpi);
				}
			}
			return n;
		}
		/// <summary>
		/// Same rule as the integer overload but without truncation, so the example above gives
		/// 62.5.
		/// </summary>
		public double LogicalToPhysical(double d)
		{
			if(IsPrinting)
			{
				if(m_nLogX != 0)
					return d * m_nLogX / ScreenDpi;
			}
			return d;
		}
		#endregion
		#region ScaleFlags
		/// <summary>
		/// The Print bit read here is what makes both LogicalToPhysical overloads scale.
		/// </summary>
		public bool IsPrinting
		{
			get
			{
				return (m_flags & (ScaleFlags.Print)) != 0;
			}
		}
		public bool HasFloor
		{
			get
			{
				return (m_flags & (ScaleFlags.Floor)) != 0;
			}
		}
		public bool EvenSpacing
		{
			get
			{
				return (m_flags & (ScaleFlags.EvenSpacing)) != 0;
			}
		}
		#endregion
	}
	//--------------------------------------------------------------------------
	#region RECT structure
	public struct RECT
	{
		/// <summary>
		/// These are edge coordinates. Width and Height are differences, so they become negative
		/// when right &lt; left or bottom &lt; top.
		/// </summary>
		public int left;
		public int top;
		public int right;
		public int bottom;
		public RECT(int l, int t, int r, int b)
		{
			left = l;
			top = t;
			right = r;
			bottom = b;
		}
		/// <summary>
		/// True only when width and height are both zero. For example, (0,0,0,5) is not empty.
		/// </summary>
		public bool IsEmpty()
		{
			return left == right && top == bottom;
		}
		public int Width
		{
			get
			{
				return right - left;
			}
		}
		public int Height
		{
			get
			{
				return bottom - top;
			}
		}
		/// <summary>
		/// Moves each edge outward, so the width grows by 2*nx and the height by 2*ny.
		/// </summary>
		public void Inflate(int nx, int ny)
		{
			left -= nx;
			right += nx;
			top -= ny;
			bottom += ny;
		}
		/// <summary>
		/// Converts edges to the origin-plus-size form: RECT(10,20,110,70) becomes
		/// Rectangle(10,20,100,50).
		/// </summary>
		public static implicit operator Rectangle(RECT r)
		{
			return new Rectangle(r.left, r.top, r.right-r.left, r.bottom-r.top);
		}
		public override string ToString()
		{
			return string.Format(System.Globalization.CultureInfo.CurrentCulture, "{0},{1},{2},{3}",
				left, top, right, bottom);
		}
		public void SetEmpty()
		{
			left = top = right = bottom = 0;
		}
		public void SetRect(int l, int t, int r, int b)
		{
			left = l;
			top = t;
			right = r;
			bottom = b;
		}
		/// <summary>
		/// Both edges count as inside on every side, so a point on the right or bottom edge matches
		/// here, unless Rectangle.Contains.
		/// </summary>
		public bool Contains(Point p)
		{
			if(p.X < left)
				return false;
			if(p.X > right)
				return false;
			if(p.Y < top)
				return false;
			if(p.Y > bottom)
				return false;
			return true;
		}
		/// <summary>
		/// Reads the fields as margin thicknesses, not coordinates. RECT(2,3,4,5) applied to
		/// (10,10,100,50) gives (8,7,106,58).
		/// </summary>
		public void InflateRectangle(ref Rectangle r)
		{
			r.X -= left;
			r.Y -= top;
			r.Width += left + right;
			r.Height += top + bottom;
		}
		/// <summary>
		/// The inverse of InflateRectangle: the same margins turn (8,7,106,58) back into
		/// (10,10,100,50). Width or height goes negative when the margins exceed it.
		/// </summary>
		public void DeflateRectangle(ref Rectangle r)
		{
			r.X += left;
			r.Y += top;
			r.Width -= left + right;
			r.Height -= top + bottom;
		}
		/// <summary>
		/// Shrinks only the sides selected: bHorz handles left and right, and bVert handles top and
		/// bottom.
		/// </summary>
		public void DeflateRectangle(ref Rectangle r, bool bHorz, bool bVert)
		{
			if(bHorz)
			{
				r.X += left;
				r.Width -= left + right;
			}
			if(bVert)
			{
				r.Y += top;
				r.Height -= top + bottom;
			}
		}
		/// <summary>
		/// The sum of the four fields, so equal RECTs always hash alike. Different ones can collide
		/// too, such as (0,0,1,1) and (1,1,0,0).
		/// </summary>
		public override int GetHashCode()
		{
			return left + top + right + bottom;
		}
		/// <summary>
		/// Requires the exact same runtime type before unboxing, then compares field by field.
		/// </summary>
		public override bool Equals(object obj)
		{
			if(obj == null)
				return false;
			if(this.GetType() != obj.GetType())
				return false;
			RECT r = (RECT)obj;
			return Equals(ref r);
		}
		public bool Equals(ref RECT r)
		{
			if(left != r.left)
				return false;
			if(right != r.right)
				return false;
			if(top != r.top)
				return false;
			if(bottom != r.bottom)
				return false;
			return true;
		}
		/// <summary>
		/// Both operators go through the ref overload of Equals, which compares all four fields
		/// without boxing.
		/// </summary>
		public static bool operator == (RECT a, RECT b)
		{
			return a.Equals(ref b);
		}
		public static bool operator != (RECT a, RECT b)
		{
			return !a.Equals(ref b);
		}
	}
	#endregion RECT structure
	//--------------------------------------------------------------------------
}
