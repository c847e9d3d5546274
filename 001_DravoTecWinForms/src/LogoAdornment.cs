/*
 * Paints a notice in place of a chart frame's background: a message naming the company, logo
 * images, a usage line and a scaled snapshot of the chart itself. Attach saves the frame's current
 * background, installs this object in its place, and moves every child control except the
 * ChartHost into a private container; Detach reverses those steps. Draw measures the text, picks
 * logo sizes from the rectangle's width and height, paints the saved background, then draws the
 * images, the snapshot and the text. The snapshot is rendered on the first draw that has room for
 * it and is cached afterwards. A static mutex serializes image loading and drawing across
 * instances.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Globalization;
using System.Diagnostics;
using System.Security;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.UI;

namespace DravoTec.WinForms {
	internal sealed class LogoAdornment:IAdornment, IUIObject {
		Chart chart;
		IAmbient ambient;
		IAdornmentHost host;
		/// <summary>
		/// Background in place before Attach; Draw paints through it and Detach hands it back to
		/// the chart.
		/// </summary>
		IAdornment savedBackground;
		/// <summary>
		/// Chart snapshot rendered once by Draw and reused until Detach or Dispose.
		/// </summary>
		Image chartImage;
		Link link;
		DockableFrame frame;
		/// <summary>
		/// Holds the frame's non-ChartHost children while attached, so the frame's own collection
		/// keeps only the ChartHost.
		/// </summary>
		ContainerControl container;

		public LogoAdornment (Chart chart) {
			this.chart = chart;
			this.ambient = chart;
			this.frame = chart.Frame as DockableFrame;
			this.host = chart;
		}

		/// <summary>
		/// The old background must be saved before this object replaces it, or Detach would have
		/// nothing to restore.
		/// </summary>
		internal void Attach () {
			savedBackground = frame.Background;
			frame.Background = this;
			InstallContainer(frame);
		}
		internal void Detach () {
			if (chartImage !=  null) chartImage.Dispose();
			RemoveContainer();
			chart.SetFrameBackground(savedBackground);
		}
		
		/// <summary>
		/// Copies the non-ChartHost children into a list first, because the collection cannot
		/// change while it is being enumerated. It then clears the old collection, puts back the
		/// first ChartHost found, and adds the others to the new one. Example: old holds a
		/// ChartHost, a panel and a toolbar; afterwards old holds the ChartHost and new holds the
		/// panel and toolbar.
		/// </summary>
		static void MoveControls(Control controlOld, Control controlNew) {
			ChartHost chartHost = null;

			Control.ControlCollection controlsOld = controlOld.Controls;
			Control.ControlCollection controlsNew = controlNew.Controls;
			ArrayList children = new ArrayList();

			foreach(Control ctrl in controlsOld) {
				if (chartHost == null)
					chartHost = ctrl as ChartHost;
				if (!(ctrl is ChartHost))
					children.Add(ctrl);
			}

			controlsOld.Clear ();
			controlsOld.Add(chartHost);

			foreach (Control ctrl in children)
				controlsNew.Add(ctrl);
		}

		/// <summary>
		/// Points the frame's layout at the moved children so the snapshot renders with them;
		/// UseFrameControls switches it back.
		/// </summary>
		void UseContainerControls(DockableFrame frame) {
			frame.Controls = container.Controls;
		}
		static void UseFrameControls(DockableFrame frame) {
			frame.Controls = frame.Container.Controls;
		}

		static void OpenUrl(string url) {
			Process.Start(url);
		}

		/// <summary>
		/// Cancel returns with no change to the license state. Otherwise the upgrade page can be
		/// opened. If starting the process throws SecurityException, the URL is shown in a message
		/// instead. In either case the notice is suppressed and the chart is refreshed.
		/// </summary>
		internal static void ShowLicenseDialog(Chart chart) {
			string url = null;

			DevStudioPromptDialog about = new DevStudioPromptDialog(chart);
			DialogResult dlgres = about.ShowDialog();

			if (dlgres == DialogResult.Cancel)
				return;

			if (about.MoreInfoSelected) {
				url = string.Format(CultureInfo.InvariantCulture, "http://{0}", GetUpgradeUrl(chart));
				try {
					OpenUrl(url);
				}
				catch (SecurityException) {
					object []args = {url};
					string str = string.Format(CultureInfo.InvariantCulture, ((IAmbient)chart).GetStringFromTable("DevStudioLink"), args);
					chart.ShowMessage(str, null);
				}
			}

			chart.License.SuppressNotice ();
			LicenseChecker.SetPrompted (true);
			chart.RefreshLicenseState ();
			chart.Invalidate ();
		}

		/// <summary>
		/// Static, so every instance takes the same lock around resource image loading and drawing.
		/// </summary>
		static System.Threading.Mutex mutex = new System.Threading.Mutex ();

		internal void InstallContainer(DockableFrame frame) {
			container = new ContainerControl();
			MoveControls(frame.Container, container);
			frame.Controls = container.Controls;
			frame.RecalcLayout (null, LayoutFlag.FullLayout | LayoutFlag.IgnoreBars);
		}
		/// <summary>
		/// Undoes InstallContainer: children go back to the frame's container before the private
		/// container is disposed.
		/// </summary>
		internal void RemoveContainer() {
			MoveControls(container, frame.Container);
			container.Dispose();
			frame.Controls = frame.Container.Controls;
			frame.RecalcLayout (null, LayoutFlag.FullLayout);
		}

		void IAdornment.RecalcLayout (AdornmentItem item, ref Rectangle rcClient, ref Rectangle rcClip, int param) {}

		void IAdornment.GetInternalOffset (IAdornment other, DockArea area, out int cx, out int cy) {
			cx = cy = 0;
		}

		AdornmentFlags IAdornment.Flags {get{return 0;}}

		IAdornmentHost IAdornment.Host {
			get {
				return host;
			}
			set {
				host = value;
			}
		}

		Color IAdornment.Color {
			get {
				return Color.Empty;
			}
			set {
			}
		}
		void IAdornment.Draw(Graphics graphics, Rectangle rectangle, Color color) {}

		static Image LoadImage(string sResource) {

			// A null name yields no image, which is how Draw drops the logo or the second image.
			return sResource == null? null: (Image)Chart.LoadResource(sResource + ".png", true);
		}

		AdornmentFlags IAdornment.Draw(AdornmentItem item, IGraphicsEx graphics, ref Rectangle rectangle, ref AdornmentInfo info, ref PaintInfo pi) {

			Point offset = new Point(0, 0);
			Color back = info.clrBack;
			
			bool backInterior = true;
			Rectangle rcWindow, rcWindowSave;

			SolidBrush brush;
			
			// The whole rectangle is filled with the adornment's back colour before anything else.
			brush = new SolidBrush (back);

			rcWindow = rcWindowSave = rectangle;

			graphics.CurrentObject = this;

			graphics.FillRectangle (brush, rectangle);

			graphics.CurrentObject = null;

			brush.Dispose ();

			// Printing lays out against the control rectangle. Without the Background flag, the
			// chart's BackColor decides the text colour. With it, only an offset is computed and
			// backInterior turns false, so the logo, snapshot and text are skipped.
			if ((pi.paintBar & PaintBar.Print) != 0) {
				rectangle = rcWindowSave = (Rectangle)ambient.ScaleInfo.m_rcControl;
			}
			else if ((pi.paintBar & PaintBar.Background) == 0) {
				back = chart.BackColor;
			}
			else {
				if ((pi.paintBar & PaintBar.Origin) == 0) {
					offset.X = ambient.ScaleInfo.m_rcControl.left;
					offset.Y = ambient.ScaleInfo.m_rcControl.top;
				}
				else {
					offset.X = frame.Origin.X - rectangle.Left;
					offset.Y = frame.Origin.Y - rectangle.Top;
				}
				backInterior = false;
			}

			Point posDev = new Point(0, 0);
			Point posLogo = new Point(0, 0);
			string strLogo = "LogoSmall";
			string strDev = null;
			int fontMsg = 8;
			int fontUse;

			// Light backgrounds (brightness above 0.5) get black text; darker ones get white.
			Color clrText = back.GetBrightness() > 0.5 ? Color.Black : Color.White;

			string strMsg = string.Format(CultureInfo.InvariantCulture, ambient.GetStringFromTable("DevStudioMsg"), GetCompanyName(chart));
			string strUse = ambient.GetStringFromTable("DevStudioUse");

			int hMsg = DrawString(graphics, fontMsg, strMsg, rectangle);
			posLogo.Y = rectangle.Top + 10 + offset.Y;
			int heightLogo = 54;

			// Width picks the layout: 600 or more uses the large second image and 14pt text, 200
			// to 599 the small one and 12pt, and under 200 uses only the taller 82-pixel logo and
			// 10pt text.
			if (rectangle.Width >= 200) {
				if (rectangle.Width >= 600) {
					strDev = "DevStudio";
					fontUse = 14;
				}
				else {
					strDev = "DevStudioSmall";
					fontUse = 12;
				}
			}
			else {
				strLogo = "Logo";
				heightLogo = 82;
				fontUse = 10;
			}

			int hUse = DrawString(graphics, fontUse, strUse, rectangle);
			int yUse = posLogo.Y + heightLogo;
			int yBottom = yUse + hUse;

			// Fallback when the stack is too tall. Example: Top 0, height 100, hUse 20 with the
			// tall logo gives 10+82+20=112, which is too tall. LogoSmall at the top gives
			// 54+20=74, which fits. If even that is too tall, the logo is dropped. The second
			// image is dropped in either case.
			if (rectangle.Height < yBottom) {
				strLogo = "LogoSmall";
				heightLogo = 54;
				posLogo.Y = rectangle.Top + offset.Y;
				yUse = posLogo.Y + heightLogo;
				yBottom = yUse + hUse;

				if (rectangle.Height < yBottom) {
					strLogo = null;
					heightLogo = 0;
					yUse = posLogo.Y;
					yBottom = yUse + hUse;
				}
				strDev = null;
			}

			ImageAttributes ia = null;
			mutex.WaitOne ();
			Image imgLogo = LoadImage(strLogo);
			Image imgDev = LoadImage(strDev);
			int widthLogo = imgLogo != null ? imgLogo.Width : 0;
			Size sizeDev = imgDev != null ? imgDev.Size : Size.Empty;
			mutex.ReleaseMutex ();

			// The logo alone is centred without offset.X; otherwise the logo and second image are
			// centred as a pair, and the second image is centred vertically within the logo's
			// height.
			if (imgDev == null) {
				posLogo.X = (rectangle.Left + rectangle.Right - widthLogo) / 2;
			}
			else {
				ia = new ImageAttributes();
				// Scales the image's RGB channels by the text colour, so black text turns them to
				// 0 and keeps alpha. White text leaves the image unchanged.
				if (clrText != Color.White) {
					ColorMatrix colorMatrix = new ColorMatrix();
					colorMatrix.Matrix00 = clrText.R/255f;
					colorMatrix.Matrix11 = clrText.G/255f;
					colorMatrix.Matrix22 = clrText.B/255f;
					ia.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
				}
				posLogo.X = rectangle.Left + (rectangle.Width - (widthLogo + sizeDev.Width))/2 + offset.X;
				posDev.X = posLogo.X + widthLogo;
				posDev.Y = posLogo.Y + (heightLogo - sizeDev.Height)/2;
			}

			graphics.Graphics.SetClip (rcWindow);

			savedBackground.Draw(graphics.Graphics, rcWindow, Color.Empty);

			if (backInterior) {
				// If the bottom message will not fit, a zero font makes DrawCenteredText skip it.
				if (rectangle.Height < yBottom + hMsg) {
					hMsg = 0;
					fontMsg = 0;
				}

				Size sizeChart = Size.Empty;

				// The snapshot keeps a 5:3 shape at the width of the image pair; 300 wide gives
				// 180 high. If that is too tall and more than 80 pixels remain, it shrinks to
				// space-10 high; otherwise no snapshot is drawn. Half of the leftover space shifts
				// everything down to centre it vertically.
				if (imgDev != null && rectangle.Width > 200) {
					sizeChart.Width = widthLogo + sizeDev.Width;
					sizeChart.Height = sizeChart.Width * 3 / 5;
					int space = rectangle.Height - (yBottom + hMsg);

					if (space - sizeChart.Height < 0) {
						if (space > 80) {
							sizeChart.Height = space - 10;
							sizeChart.Width = sizeChart.Height * 5 / 3;
						}
						else {
							sizeChart = Size.Empty;
						}
					}

					if (!sizeChart.IsEmpty) {
						space -= sizeChart.Height;
						space /= 2;
						posLogo.Y += space;
						posDev.Y += space;
						yUse += space;
						yBottom += space;
					}
				}

				mutex.WaitOne ();
				if (imgLogo != null)
					graphics.DrawImage(imgLogo, posLogo.X, posLogo.Y);

				if (imgDev != null) {
					if (ia != null) {
						Rectangle rcDev = new Rectangle(posDev, sizeDev);
						graphics.DrawImage(imgDev, rcDev, 0, 0, sizeDev.Width, sizeDev.Height, GraphicsUnit.Pixel, ia);
						ia.Dispose();
					}
					else {
						graphics.DrawImage(imgDev, posDev.X, posDev.Y);
					}
				}
				mutex.ReleaseMutex ();

				if (!sizeChart.IsEmpty) {
					IAdornment border = null;
					Color backColor = Color.Empty;
					bool exported = false;

					// While rendering, the background, border and notice are removed and the moved
					// controls are used, so the snapshot shows the plain chart. A metafile is made
					// at 4x size, falling back to a 2x bitmap on SecurityException.
					if (chartImage == null) {
						exported = true;
						border = frame.Border;
						if (chart.ShouldSerializeBackColor())
							backColor = chart.BackColor;

						frame.Background = null;
						frame.Border = null;
						UseContainerControls(frame);
						chart.License.SuppressNotice ();

						try {
							chart.IgnoreBackground = true;
							chart.ExportImageSize = new Size(sizeChart.Width * 4, sizeChart.Height * 4);
							chartImage = chart.RenderMetafile(null);
						}
						catch (SecurityException) {
							chart.ExportImageSize = new Size(sizeChart.Width * 2, sizeChart.Height * 2);
							chartImage = chart.RenderBitmap(null);
						}

						chart.IgnoreBackground = false;
						chart.License.RestoreNotice ();
					}

					// The snapshot is centred under the image pair, starting just below the usage
					// text.
					int xChart = posLogo.X + (widthLogo + sizeDev.Width - sizeChart.Width)/2;
					RectangleF rcChart = new RectangleF(xChart, yBottom, sizeChart.Width, sizeChart.Height);
					graphics.DrawImage(chartImage, rcChart);

					// Frame state is restored only on the draw that swapped it out.
					if (exported) {
						frame.Background = this;
						frame.Border = border;
						UseFrameControls(frame);
						if (!backColor.IsEmpty)
							chart.BackColor = backColor;
						chart.ExportImageSize = Size.Empty;
						frame.RecalcLayout (null, LayoutFlag.FullLayout | LayoutFlag.NoVisible);
					}
				}

				// The usage text sits at yUse; -1 makes the message bottom-aligned in the window.
				DrawCenteredText(graphics, rcWindowSave, yUse, fontUse, strUse, clrText);
				DrawCenteredText(graphics, rcWindowSave, -1, fontMsg, strMsg, clrText);
			}

			graphics.Graphics.ResetClip ();

			return AdornmentFlags.FlagEndDraw;
		}

		void IDisposable.Dispose () {
			if (chartImage != null) {
				chartImage.Dispose ();
				chartImage = null;
			}
			ChartUtil.SafeDispose(container);
		}

		HitType IHitTestElement.HitType {get{return HitType.Plot;}}
		object IHitTestElement.ContextData{get{return null;}}

		int IUIObject.GetCommandMenu() {
			return -1;
		}

		void IUIObject.OnCommandEvent(object sender, CommandsEventArgs e, ref bool handled) {}

		/// <summary>
		/// The Link is built on first request and reused afterwards.
		/// </summary>
		object IUIObject.GetValue(UIValue value) {
			if (value == UIValue.Link) {
				if (link == null) {
					link = new Link();
					link.Url = "http://" + GetUpgradeUrl(chart);
				}
				return link;
			}
			else {
				return null;
			}
		}

		bool IUIObject.MouseTrack(int x, int y) {
			return false;
		}

		string IUIObject.GetString(UIString value) {
			return null;
		}

		/// <summary>
		/// Finds "key=" in the license info and returns the text up to the next ';' or the end. The
		/// default is returned when the info is null or the key is absent. Example:
		/// "DSN=Foo;DSU=bar" with DSN gives "Foo".
		/// </summary>
		static string GetLicenseValue(Chart chart, string search, string sIdDefault) {
			string str = chart.License.GetInfo();

			string s = string.Format (CultureInfo.InvariantCulture, "{0}=", search);
			int l = s.Length;

			int idx = str == null? -1: str.IndexOf(s);
			if (idx == -1) return sIdDefault;
			idx += l;

			int len = str.IndexOf(';', idx);
			if (len == -1) len = str.Length;

			return str.Substring(idx, len - idx);
		}

		internal static string GetUpgradeUrl(Chart chart) {
			return GetLicenseValue(chart, "DSU", "www.vendor.example/upgradedevstudio/");
		}
		internal static string GetCompanyName(Chart chart) {
			return GetLicenseValue(chart, "DSN", "Example Vendor");
		}

		/// <summary>
		/// Only measures and returns a height: 0 for a zero font, one line's height for a null
		/// message, or otherwise the height with wrapping at the rectangle's width.
		/// </summary>
		static int DrawString(IGraphicsEx graphics, int fontSize, string sMessage, Rectangle rcStr) {
			Font font;
			int height;

			if (fontSize == 0)
				return 0;

			font = new Font("Verdana", fontSize);

			if (sMessage == null)
			{
				height = (int)font.GetHeight(graphics.Graphics);
			}
			else
			{
				SizeF sz = graphics.Graphics.MeasureString(sMessage, font, rcStr.Width);

				height = (int)sz.Height;
			}
			font.Dispose();

			return height;
		}

		/// <summary>
		/// A non-negative y sets the top, and the text is centred unless it is wider than the
		/// window, in which case it is left-aligned. A negative y aligns the text to the window's
		/// bottom.
		/// </summary>
		internal static void DrawCenteredText(IGraphicsEx graphics, Rectangle rcWindow, int y, int fontSize, string sMessage, Color clrText) {
			if (fontSize == 0)
				return;

			Font font = new Font("Verdana", fontSize);
			Brush textBrush = new SolidBrush(clrText);

			StringFormat format = new StringFormat();
			Size sz = graphics.MeasureString(sMessage, font).ToSize();

			format.Alignment = StringAlignment.Center;

			if (y >= 0) {
				rcWindow.Y = y;
				if (sz.Width > rcWindow.Width)
					format.Alignment = StringAlignment.Near;
			}
			else {
				format.LineAlignment = StringAlignment.Far;
			}

			graphics.DrawString(sMessage, font, textBrush, rcWindow, format);
			format.Dispose();
			textBrush.Dispose();

			font.Dispose ();
		}
	}
}
