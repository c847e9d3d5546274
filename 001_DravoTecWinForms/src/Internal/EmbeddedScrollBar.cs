using System;
using System.Drawing;
using System.Windows.Forms;

#pragma warning disable 1591

namespace DravoTec.WinForms.Internal
{

	public sealed class EmbeddedScrollBar : IDisposable
	{
		public const int SizeInPixels = 8;
		
		const int DelayBeforeFirstEvent = 500; // milliseconds
		const int DelayBeforePeriodic = 100; // milliseconds

		private Rectangle	rBox;	// the boundaries of all the scrollbar, inclusive of arrows, thumb, track
		private Rectangle	rThumb;	// the bounderies of the thumb
		
		private int 		iThumbSize;
		private int			iTrackSize;
		private int			iArrowClick;
		private int 		iCurPos;
		private Flags 	flags;

		private double		viewPercentage;

		private IScrollBarContainer owner;
		private bool		bTracking;
		private int 		iPrevPos;
		private Point		startPos;
		
		private ScrollPart	arrow;
		private Timer		timer;

		public					EmbeddedScrollBar	(IScrollBarContainer owner)
		{
			this.owner = owner;
		}

		#region IDisposable Members

		public void Dispose()
		{
			if (timer!=null)
				timer.Dispose();
		}

		#endregion

		#region Interaction interface

		// Description: If the coordinates make a hit, returns true
		//
		// Arguments	x	the x coordinate
		//				y	the y coordinates
		//
		// Return		true if hit
		public bool				IsHit				(int x, int y)
		{
			ScrollPart[]	arrows;
			int iCounter;

			// The arrow is cleared on every test. BeginTrack reads the result of this test to
			// choose between stepping by arrow and dragging the thumb.
			arrow = null;
			// rThumb is set only while painting, so hit tests use the layout from the last paint.
			if (rThumb.Contains(x, y))
				return true;

			arrows = perform_GetArrows();
			for (iCounter = 0; iCounter < arrows.Length; iCounter++)
			{
				if (arrows[iCounter].HitTest(x, y))
				{
					arrow = arrows[iCounter];
					return true;
				}
			}
			return false;
		}

		// Description: If the scrollbar is visible and the coordinates make a hit, starts the tracking operation
		//
		// Arguments	x	the x coordinate
		//				y	the y coordinates
		//
		// Return		true if track is done
		/// <include file='Interface.xml' path='interface/class[@name="EmbeddedScrollBar"]/*'/>
		public bool				OnMouseDown			(int x, int y)
		{
			if (!Visible)
				return false;

			if (IsHit(x,y))
			{
				BeginTrack(x, y);
				return true;
			}
			return false;
		}

		// Description: If the coordinates make a hit, updates track operation
		//
		// Arguments	x	the x coordinate
		//				y	the y coordinates
		//
		// Return		true if track is done
		/// <include file='Interface.xml' path='interface/class[@name="EmbeddedScrollBar"]/*'/>
		public bool				OnMouseMove			(int x, int y)
		{
			if (!bTracking)
				return false;

			Track(x, y);
			return true;
		}

		// Description: Ends current track if active
		//
		// Return		true if track is done
		/// <include file='Interface.xml' path='interface/class[@name="EmbeddedScrollBar"]/*'/>
		public bool				OnMouseUp			()
		{
			if (!bTracking)
				return false;

			EndTrack();
			bTracking = false;
			return true;

		}

		#region Timer events

		private void	timer_Tick	(object sender, EventArgs e)
		{
			if (arrow == null)
				return;

			// For a press on the track, paging stops once the thumb has moved under the point
			// where the press began. rThumb is the rectangle from the last paint, so this relies
			// on the owner repainting after each update.
			if (arrow.IsHovered() && rThumb.Contains(startPos))
				return;

			ClickArrow();
			// The first repeat waits DelayBeforeFirstEvent. Every tick after that uses the shorter
			// DelayBeforePeriodic.
			timer.Interval = DelayBeforePeriodic;
		}
		#endregion
		#endregion

		// Description: Initializes parameters of the scrollbar
		//
		// Arguments	windowSize		size in pixels of the area the scrollbar spans
		//				viewPercentage	percentage of the total scrollable area the view can see
		//				scrollSize		farest scroll position that the scrollbar will permit
		//				flags			the scrollbar flags
		//
		public void				Initialize			(int windowSize, double viewPercentage, int scrollSize, Flags flags)
		{
			iTrackSize = scrollSize;
			// Keeps the current position within a range that has shrunk.
			iCurPos = Math.Min(iTrackSize, iCurPos);

			this.viewPercentage = viewPercentage;
			this.flags = flags;

			// iMax is the full scrollable length in pixels. The arrows' 2*SizeInPixels is then
			// taken off to leave the track.
			int iMax		= (int) (windowSize/this.viewPercentage);

			windowSize-=2*SizeInPixels;

			// When everything fits, a page click does not move the position.
			if (iMax <= windowSize)
			{	//%^%^%^%^%^%^^%^%^%^%^%^^%^%^%
				iArrowClick	= 0;
			}
			else 
			{
				// The page step is the visible track expressed in position units. For example,
				// windowSize 100 and viewPercentage 0.5 give iMax 200 and a track of 84. With Size
				// 116 the step is 84*116/116 = 84.
				iArrowClick	= windowSize * iTrackSize / (iMax - windowSize);
			}

			// The thumb is proportional to the view, clamped to the track. With the numbers above
			// it is 0.5*84 = 42.
			iThumbSize	= (int) (this.viewPercentage * windowSize);
			if (iThumbSize > windowSize)
			{	//%^%^%^%^%^%^^%^%^%^%^%^^%^%^%
				iThumbSize = windowSize;
			}
		}
		#region Scroll Arrows

		// returns scroll arrows arranged in the following order
		// 0 - Previous
		// 1 - Next
		// depending on the horizontal flag the arrow may have different
		// screen positions
		private ScrollPart[]		perform_GetArrows	()
		{
			ScrollPart[] list = new ScrollPart[2];
			// 0,1 Horizontal arrows: Left  - Right
			if ((flags & Flags.Horz) != 0)
			{
				list[0] = new ScrollPart(rBox, rThumb, ArrowDirection.Left);
				list[1] = new ScrollPart(rBox, rThumb, ArrowDirection.Right);
			}
			else// 2,3 Vertical arrows:   Up - Down
			{
				list[0] = new ScrollPart(rBox, rThumb, ArrowDirection.Up);
				list[1] = new ScrollPart(rBox, rThumb, ArrowDirection.Down);
			}
			return list;
		}

		#endregion

		#region Track events

		// Description: Starts to track the position of the thumb, so the user can manually
		//				move it to a new position in the track
		//
		// Arguments	x,y	the starting mouse position
		public UITrackDirection	BeginTrack			(int x, int y)
		{
			// This saves the start position for the drag offset, for CancelTrack, and for the
			// DelayMove check in EndTrack.
			iPrevPos = iCurPos;
			bTracking = true;
			startPos = new Point(x, y);

			if (arrow!=null) // track arrow
			{
				timer = new Timer();
				timer.Interval = DelayBeforeFirstEvent;
				timer.Tick += new EventHandler(timer_Tick);				
				// The first step happens at once on press. The timer then repeats it while the
				// press is held.
				ClickArrow();
				timer.Start();
				return UITrackDirection.Arrow;
			}
			else 
				if (Horizontal) // track horizontal thumb
				{
					return UITrackDirection.Horizontal;
				}
				else // track vertical thumb
				{
					return UITrackDirection.Vertical;
				}
		}

		// Description: Moves the thumb based on the current mouse position
		//
		// Arguments	x,y	the current mouse position
		public void				Track				(int x, int y)
		{
			// Arrow and track presses are driven by the timer, not by mouse movement.
			if (arrow!=null)
				return;

			bool bHorz = (flags&Flags.Horz)!=0; 

			int pos, size, delta;
				

			if (bHorz)
			{
				// The delta is always measured from where the drag began, added to the position
				// saved at BeginTrack. This means rounding errors do not build up across moves.
				pos		= startPos.X;         // starting mouse position
				delta	= x - pos;     // (signed) difference
				size	= rBox.Width;
			}
			else
			{
				pos		= startPos.Y;         // starting mouse position
				// Vertical positions grow upward by default, so moving the mouse up gives a
				// positive delta. Top2Bottom flips this so that positions grow downward.
				delta	= pos - y;     // (signed) difference
				size	= rBox.Height;

				if ((flags&Flags.Top2Bottom)!=0)
					delta=-delta;
			}

			// The drag maps pixels to positions over the travel the thumb has, the box length less
			// the thumb and a small margin. For example, with a 100-pixel box, a 20-pixel thumb
			// and Size 770, a 7-pixel drag moves the position by 7*770/77 = 70. The result is
			// clamped to 0..Size.
			int newPos=iPrevPos + (delta) * iTrackSize / (size - 3 - iThumbSize);
            
			newPos = Math.Max( Math.Min( newPos, iTrackSize ), 0);
			bool bUpdate=(iCurPos!=newPos);
			iCurPos = newPos;

			// With DelayMove the owner is not told during the drag. EndTrack sends a single update
			// instead.
			if (bUpdate && (flags & Flags.DelayMove) == 0)
				owner.UpdateScrollPosition(this);
		}

		// Description: Ends tracking
		public void			EndTrack			()
		{
			// The deferred update is sent only when the drag actually changed the position.
			if ((flags & Flags.DelayMove) != 0 && iCurPos != iPrevPos)
				owner.UpdateScrollPosition(this);

			bTracking = false;

			if (timer != null)
			{	//%^%^%^%^%^%^^%^%^%^%^%^^%^%^%
				timer.Stop();
				timer.Dispose();
				timer = null;
			}
		}

		// Description: Ends tracking and restores position to prior to tracking
		public bool			CancelTrack			()
		{
			EndTrack();

			// This returns whether the restore changed the position, so the caller knows to notify
			// or repaint.
			bool pos = iCurPos != iPrevPos;
			iCurPos = iPrevPos;
			return pos;
		}
		/// <include file='Interface.xml' path='interface/class[@name="EmbeddedScrollBar"]/*'/>
		public bool			IsTracking			()
		{
			return bTracking;
		}
		
		private void			ClickArrow			()
		{
			if (arrow != null)
			{	//%^%^%^%^%^%^^%^%^%^%^%^^%^%^%
				// A press on an arrow button moves by one. A press on the track beside the thumb
				// moves by a page of iArrowClick.
				int iClick = arrow.GetStepSign((flags & Flags.Top2Bottom) != 0);
				if (arrow.IsHovered())
					iClick *= iArrowClick;
				iCurPos += iClick;
				iCurPos = Math.Max(iCurPos, 0);
				iCurPos = Math.Min(iCurPos, iTrackSize);
				if (owner != null)
					owner.UpdateScrollPosition(this);
			}
		}

		#endregion

		#region Properties

		public int Position
		{
			get
			{
				return iCurPos;
			}

			set
			{
				iCurPos = value;
			}
		}

		public int Size
		{
			get
			{
				return iTrackSize;
			}
		}

		public double ViewPercentage
		{
			get
			{
				return viewPercentage;
			}
		}

		public Rectangle Box
		{
			get
			{
				return rBox;
			}
		}

		/// <include file='Interface.xml' path='interface/class[@name="EmbeddedScrollBar"]/*'/>
		public bool Horizontal
		{
			get
			{
				return (flags & Flags.Horz) != 0;
			}
		}

		public bool Visible
		{
			get
			{
				return (flags & Flags.Hidden) == 0;
			}

			set
			{
				if (value)
					flags &= ~Flags.Hidden;
				else
					flags |= Flags.Hidden;
			}
		}

		public bool IsActive
		{
			get
			{
				return iTrackSize > 0 && Visible;
			}
		}
		/// <include file='Interface.xml' path='interface/class[@name="EmbeddedScrollBar"]/*'/>
		public Flags ScrollFlags
		{
			get
			{
				return flags;
			}

			set
			{
				flags = value;
			}
		}

		#endregion

		#region IEmbeddedScrollBar Members

		void		paint_DrawScrollBar		(IGraphicsEx gx, Color colorBox, Color colorThumb)
		{
			// IsActive requires Size > 0, which guards the divisions by iTrackSize below.
			if (!IsActive)
				return;

			bool	bHorz=((flags&(Flags.Horz))!=0),
					bTop2Bottom=((flags&(Flags.Top2Bottom))!=0);

			int	iVarStart = SizeInPixels+2; // start of variable region

			//	%^%^ THUMB ^%^%^
			//
			{
				if (iThumbSize >= 8)
				{	//%   View occuppies less than 100% of the total   %
					;
				}
				else
				{	//!    View holds all tracking points in scope    !
					// This raises iThumbSize to the minimum drawable size. The stored value also
					// feeds the drag divisor in Track.
					iThumbSize = 8;
				}

				if (bHorz)
				{
					int iUseableArea = rBox.Width - 2 * SizeInPixels - 2 - 2;
					// The thumb slides over the track length minus its own size. Position 0 places
					// it at the start and Size places it at the end.
					int iThumbPosition = iVarStart + (iUseableArea - iThumbSize) * iCurPos / iTrackSize;
					int	x = rBox.X + iThumbPosition;
					rThumb = new Rectangle(x, rBox.Y + 2, iThumbSize, 5);

				}
				else
				{
					int iUseableArea = rBox.Height - 2 * SizeInPixels - 2 - 2;
					int iThumbPosition = iVarStart + (iUseableArea - iThumbSize) * iCurPos / iTrackSize;

					int	y;
					if (bTop2Bottom)
						y = rBox.Top + iThumbPosition;
					else
						y = rBox.Bottom - iThumbSize - iThumbPosition;
					rThumb = new Rectangle(rBox.X + 2, y, 5, iThumbSize);
				}
			}

			SmoothFlags smoothing=gx.Smooth;
			// Rectangles are drawn without smoothing so they stay crisp. Smoothing is restored
			// before the triangular arrows are drawn.
			gx.Smooth=SmoothFlags.None;

			if ((flags & Flags.DrawBox) != 0)
			{
				// draw the area and its border
				using (Brush boxBrush = new SolidBrush(colorBox))
					gx.FillRectangle(boxBrush, rBox.X, rBox.Y, rBox.Width, rBox.Height);

				using (Pen pen = pen_Create(colorThumb, 1))
					gx.DrawRectangle(pen, rBox.X, rBox.Y, rBox.Width, rBox.Height);
			}

			using (Brush brush = new SolidBrush(colorThumb))
			{
				gx.FillRectangle(brush, rThumb.X, rThumb.Y, rThumb.Width, rThumb.Height);
				gx.Smooth=smoothing;

				ScrollPart[] arrows = perform_GetArrows();
				for (int i=0; i<arrows.Length; i++)
				{
					ScrollPart arrow = arrows[i];
					arrow.Draw(gx, brush);
				}
			}
		}

		private static Pen pen_Create(Color color, float width)
		{
			return new Pen(color, width);
		}

		#endregion

		public void			Paint					(IGraphicsEx gx, Color colorBox, Color colorThumb, ref Rectangle rBox)
		{
			// The box is stored before drawing, since layout, hit tests and arrows all read it.
			this.rBox = rBox;
			paint_DrawScrollBar(gx, colorBox, colorThumb);
		}

		#region Nested type: ScrollPart

		private class ScrollPart
		{
			public const int ArrowLength = 9;
			Rectangle rBox, rThumb;
			private ArrowDirection direction;
			private bool pressed;

			public ScrollPart(Rectangle rBox, Rectangle rThumb, ArrowDirection dir)
			{
				this.direction = dir;
				switch (direction)
				{
					case ArrowDirection.Down:
						this.rBox = new Rectangle(rBox.X + 1, rBox.Bottom - (ArrowLength - 1) + 1, ArrowLength - 2 - 1, ArrowLength - 2 - 1);
						// rThumb here is the track segment that runs from the thumb to the arrow,
						// not the thumb itself. It is used for page clicks.
						this.rThumb = new Rectangle(rThumb.X, rThumb.Bottom + 1, rThumb.Width, rBox.Bottom - ArrowLength - rThumb.Bottom - 2);
						break;
					case ArrowDirection.Up:
						this.rBox = new Rectangle(rBox.X + 1, rBox.Y + 1, ArrowLength - 2 - 1, ArrowLength - 2 - 1);
						this.rThumb = new Rectangle(rThumb.X, rBox.Y + ArrowLength + 1, rThumb.Width, rThumb.Y - (rBox.Y + ArrowLength) - 2);
						break;
					case ArrowDirection.Left:
						this.rBox = new Rectangle(rBox.X + 1, rBox.Y + 1, ArrowLength - 3 - 1, ArrowLength - 2 - 1);
						this.rThumb = new Rectangle(rBox.X + ArrowLength + 1, rThumb.Y, rThumb.X - (rBox.X + ArrowLength) - 2, rThumb.Height);
						break;
					case ArrowDirection.Right:
						this.rBox = new Rectangle(rBox.Right - (ArrowLength - 1) + 2, rBox.Y + 1, ArrowLength - 2 - 1, ArrowLength - 2 - 1);
						this.rThumb = new Rectangle(rThumb.Right + 1, rThumb.Y, rBox.Right - ArrowLength - rThumb.Right - 2, rThumb.Height);
						break;
				}
			}

			public ArrowDirection GetDirection()
			{
				return direction;
			}

			/// <summary>
			/// Up and Right give +1, while Left and Down give -1. With top2bottom the sign of the
			/// vertical arrows is reversed, so position still follows the screen direction.
			/// </summary>
			public int GetStepSign(bool top2bottom)   // click sign
			{
				int modifier = 1;
				if (top2bottom && (direction == ArrowDirection.Up || direction == ArrowDirection.Down))
					modifier = -1;

				if (direction == ArrowDirection.Left || direction == ArrowDirection.Down)
					modifier = -modifier;

				return modifier;
			}

			// Description: Paints the arrow on the scrollbar
			//
			// Arguments	gx		the graphics to paint on
			//				aBrush	the brush to use for painting
			public void Draw(IGraphicsEx gx, Brush aBrush)
			{
				Point[] points = null;
				Rectangle backing = Rectangle.Empty;
				switch (direction)
				{
					case ArrowDirection.Up:
						Point[] y =
							{
								new Point((rBox.X + rBox.Right)/2, rBox.Y),// upper
								new Point(rBox.Right, rBox.Bottom),// lower, right
								new Point(rBox.X, rBox.Bottom),// lower, left
							};
						points = y;
						backing=new Rectangle(rBox.X, rBox.Bottom + 1, 8,1);
						break;

					case ArrowDirection.Down:
						Point[] x =
							{
								new Point((rBox.X + rBox.Right)/2, rBox.Bottom),// lower
								new Point(rBox.Right, rBox.Y),// upper, right
								new Point(rBox.X, rBox.Y),// upper, left
							};
						points = x;
						backing=new Rectangle(rBox.X, rBox.Y-2, 8,1);
						break;
					case ArrowDirection.Left:
						Point[] z =
							{
								new Point(rBox.X, (rBox.Y + rBox.Bottom)/2),// left
								new Point(rBox.Right, rBox.Y),// upper, right
								new Point(rBox.Right, rBox.Bottom),// lower, right
							};
						points = z;
						backing=new Rectangle(rBox.Right+1, rBox.Y,1,8);
						break;
					case ArrowDirection.Right:
						Point[] w =
							{
								new Point(rBox.Right, (rBox.Y + rBox.Bottom)/2),// right
								new Point(rBox.X, rBox.Y),// upper, left
								new Point(rBox.X, rBox.Bottom),// lower, left
							};
						points = w;
						backing=new Rectangle(rBox.X - 2, rBox.Y,1,8);
						break;
				}
				SmoothFlags smoothing=gx.Smooth;
				gx.Smooth=SmoothFlags.None;
				gx.FillRectangle(aBrush, backing);
				gx.Smooth=smoothing;
				gx.FillPolygon(aBrush, points);
			}
			/// <summary>
			/// The pressed state is reset on every hit test. It is set only when the point falls in
			/// the track segment between this arrow and the thumb, not on the button itself.
			/// </summary>
			public bool				HitTest			(int x, int y)
			{
				pressed = false;
				if (this.rBox.Contains(x, y))
				{
					return true;
				}
				else
				{
					pressed = this.rThumb.Contains(x, y);
					return pressed;
				}
			}

			public Rectangle		GetButtonRect	()
			{
				return rBox;
			}

			public Rectangle		GetTrackRect	()
			{
				return rThumb;
			}

			public bool				IsHovered		()
			{
				return pressed;
			}
		}
		#endregion
		#region Nested type: Flags

		[Flags]
		public enum Flags
		{
			None = 0,
			Horz = 1,
			DrawBox = 2,
			Top2Bottom = 4,
			Hidden = 8,
			DelayMove = 16,
		}

		#endregion

		private enum ArrowDirection
		{ 
			Up,
			Down, 
			Left, 
			Right
		}
	}
}
