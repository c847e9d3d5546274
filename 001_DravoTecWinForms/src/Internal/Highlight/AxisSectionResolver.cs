/*
 * Highlights one axis section. Section shapes and section text are highlighted when they are this
 * section and dimmed otherwise, and axis items are dimmed. Every other item goes to the
 * AxisValueResolver base, whose data values are judged by CheckDataValue against the section's
 * From and To, copied at construction.
 */
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public class AxisSectionResolver : AxisValueResolver
	{
		public override bool Equals( object obj )
		{
			AxisSectionResolver axisSectionResolver = obj as AxisSectionResolver;
			return axisSectionResolver != null && axisSectionResolver.section == this.section;
		}

		public override int GetHashCode()
		{
			return this.section.GetHashCode();
		}
		
		public AxisSectionResolver( Chart chart, Axis axis, AxisSection section ) : base( chart, axis, 0.0, HighlightCondition.GreaterThan, false )
		{
			this.from = section.From;
			this.to = section.To;
			this.section = section;
		}

		protected override HighlightState CheckDataValue( double value )
		{
			bool highlighted;
			// The range is inclusive: with From 10 and To 20, the values 10 and 20 are highlighted
			// and 9.9 is dimmed.
			if ( value >= this.from )
			{
				highlighted = ( value <= this.to );
			}
			else
			{
				highlighted = false;
			}
			// When the inherited shiftDown flag is set, the result is inverted, so values outside
			// the section are highlighted.
			if ( this.shiftDown )
			{
				highlighted = !highlighted;
			}
			if ( highlighted )
			{
				return HighlightState.Highlighted;
			}
			return HighlightState.Dimmed;
		}
		
		public override HighlightState GetState( HighlightType itemType, object item )
		{
			if ( itemType == HighlightType.AxisSectionText || itemType == HighlightType.AxisSection )
			{
				AxisSectionTest axisSectionTest = (AxisSectionTest)item;
				if ( axisSectionTest.Section == this.section )
				{
					return HighlightState.Highlighted;
				}
				return HighlightState.Dimmed;
			}
			else
			{
				if ( itemType == HighlightType.Axis )
				{
					return HighlightState.Dimmed;
				}
				return base.GetState( itemType, item );
			}
		}
		
		private double from;
		
		private double to;
		
		private AxisSection section;
	}
}
