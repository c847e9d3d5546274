/*
 * Read-only pairing of an axis and a section, passed as the item when section shapes or section
 * text are checked for highlighting.
 */
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public sealed class AxisSectionTest
	{
		public AxisSection Section
		{
			get
			{
				return this.section;
			}
		}

		public Axis Axis
		{
			get
			{
				return this.axis;
			}
		}
		
		public AxisSectionTest( Axis axis, AxisSection section )
		{
			this.axis = axis;
			this.section = section;
		}
		
		private Axis axis;
		
		private AxisSection section;
	}
}
