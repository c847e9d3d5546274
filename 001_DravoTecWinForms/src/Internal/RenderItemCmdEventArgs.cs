/*
 * Event data that starts empty (null strings, zero indices) and has a setter on every property, so
 * the raiser and the handlers can pass values in either direction.
 */
using System;

namespace DravoTec.WinForms.Internal
{
	public sealed class RenderItemCmdEventArgs : EventArgs
	{
		private string	innerHtml;
		private int		index;
		private int		subIndex;
		private string	imageName;

		public RenderItemCmdEventArgs()
		{
		}
		public string InnerHtml
		{
			get
			{
				return innerHtml;
			}
			set
			{
				innerHtml = value;
			}
		}
		public int Index
		{
			get
			{
				return index;
			}
			set
			{
				index = value;
			}
		}
		public int SubIndex
		{
			get
			{
				return subIndex;
			}
			set
			{
				subIndex = value;
			}
		}
		public string ImageName
		{
			get
			{
				return imageName;
			}
			set
			{
				imageName = value;
			}
		}
	}
}
