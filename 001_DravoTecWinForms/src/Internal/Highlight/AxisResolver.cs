/*
 * Drives highlighting when one axis is the target: that axis is highlighted, axes of the same
 * orientation are dimmed, and all other items stay normal. CanHighlight accepts only axis items.
 */
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public class AxisResolver : IHighlightResolver
	{
		#region IHighlightResolver Members
		HighlightState IHighlightResolver.GetState( HighlightType itemType, object item )
		{
			if ( itemType == HighlightType.Axis )
			{
				AxisValue axisValue = (AxisValue)item;
				if ( axisValue.Axis == this.axis )
				{
					return HighlightState.Highlighted;
				}
				// The same IsY result means the same orientation, e.g. a second Y axis while a Y
				// axis is the target; axes of the other orientation fall through to Normal.
				if ( axisValue.Axis.IsY() == this.axis.IsY() )
				{
					return HighlightState.Dimmed;
				}
			}
			return HighlightState.Normal;
		}

		Highlightable IHighlightResolver.CanHighlight( HighlightType itemType, object item )
		{
			if ( itemType == HighlightType.Axis )
			{
				AxisValue axisValue = (AxisValue)item;
				// Writes the target axis into the caller's AxisValue.
				axisValue.Axis = this.axis;
				return Highlightable.Yes;
			}
			return Highlightable.No;
		}

		
		bool IHighlightResolver.OnKey( bool down, KeyEventArgs e )
		{
			return false;
		}

		HighlightingEventArgs IHighlightResolver.GetHighlightingEventArgs()
		{
			return new HighlightingEventArgs( this.axis );
		}
		#endregion
		
		public AxisResolver( Axis axis )
		{
			this.axis = axis;
		}

		public override bool Equals( object obj )
		{
			AxisResolver axisResolver = obj as AxisResolver;
			return axisResolver != null && this.axis == axisResolver.axis;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
		
		private Axis axis;
	}
}
