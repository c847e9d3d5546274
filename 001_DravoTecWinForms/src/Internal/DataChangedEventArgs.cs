/*
 * Event data that carries no values, so handlers learn only that the event was raised.
 */
using System;

namespace DravoTec.WinForms.Internal
{
	#region DataChanged
	public class DataChangedEventArgs : EventArgs
	{
		public DataChangedEventArgs()
		{
		}
	}
	#endregion DataChanged
}
