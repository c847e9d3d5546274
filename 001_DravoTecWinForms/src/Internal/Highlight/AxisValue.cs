/*
 * Mutable axis-and-value item that resolvers compare against their target axis.
 * AxisResolver.CanHighlight overwrites its Axis, and the one-argument constructor leaves Value at
 * 0.
 */
using System.Windows.Forms;



namespace DravoTec.WinForms.Internal.Highlight
{
	public sealed class AxisValue
	{
		public Axis Axis
		{
			get
			{
				return this.axis;
			}
			set
			{
				this.axis = value;
			}
		}

		public double Value
		{
			get
			{
				return this.val;
			}
			set
			{
				this.val = value;
			}
		}
		
		public AxisValue( Axis axis, double value )
		{
			this.axis = axis;
			this.val = value;
		}

		public AxisValue( Axis axis )
		{
			this.axis = axis;
		}
		
		private Axis axis;
		
		private double val;
	}
}
