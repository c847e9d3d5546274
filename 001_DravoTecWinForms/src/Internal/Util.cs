/*
 * Static helpers for substring extraction, design-time change notification and reflection lookup
 * of designer types, plus an attribute with no members that can mark properties. The designer
 * assembly is loaded on first lookup and cached in a static field, so later lookups reuse it.
 */
using System;
using System.Windows.Forms;
using System.Reflection;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Diagnostics.CodeAnalysis;
using System.ComponentModel;
namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// Very useful functions for handling the regular things.
	/// </summary>
	internal struct DesignerHelpers
	{
		/// <summary>
		/// Set by the first successful FindDesignerType load and reused afterwards.
		/// </summary>
		static System.Reflection.Assembly designerAssemblyCache;
		internal const double DoubleMax = System.Double.MaxValue;

		/// <summary>
		/// Returns the text after the first occurrence of after, up to the next delimiter, or to
		/// the end if there is none. With "a=1;b=2", "b=" and ';', the result is "2". A null after
		/// starts at index 0; an after that is not found gives an empty string.
		/// </summary>
		internal static string ExtractBetween(string text, string after, char delimiter)
		{
			int startIndex, endIndex;

			if(after == null)
				startIndex = 0;
			else
			{
				startIndex = text.IndexOf(after);
				if(startIndex == -1)
					return string.Empty;

				startIndex += after.Length;
			}

			endIndex = text.IndexOf(delimiter, startIndex);

			if(endIndex == -1)
				return text.Substring(startIndex);

			return text.Substring(startIndex, endIndex - startIndex);
		}
		/// <summary>
		/// For each component, the Chart property set by reflection is wrapped in changing/changed
		/// notifications when the site offers a change service. A component without a settable
		/// Chart throws MissingMethodException, which is swallowed so the changed notice and the
		/// TypeDescriptor refresh still happen.
		/// </summary>
		internal static void NotifyComponentsChanged(System.ComponentModel.IComponent[] components, object argument)
		{
			foreach(System.ComponentModel.IComponent c in components)
			{
				System.ComponentModel.Design.IComponentChangeService changeService = null;
				ISite site = c.Site;
				if(site != null)
				{
					changeService =
							(System.ComponentModel.Design.IComponentChangeService)(site.GetService(typeof(System.ComponentModel.Design.IComponentChangeService)));
				}

				// Announce that we are about to change the component
				if(changeService != null)
					changeService.OnComponentChanging(c, null);

				try
				{
					c.GetType().InvokeMember("Chart",
								BindingFlags.SetProperty,
								null,
								c,
								new object[] { argument });
				}
				catch(MissingMethodException) {}

				// Inform the changeService that the components changed
				if(changeService != null)
					changeService.OnComponentChanged(c, null, null, null);

				TypeDescriptor.Refresh(c);
			}
		}
		/// <summary>
		/// Any load or lookup failure is caught and returns null. The name is prefixed with the
		/// designer namespace, and GetType returns null when no such type exists.
		/// </summary>
		public static System.Type FindDesignerType(string type)
		{
			try
			{
				if(designerAssemblyCache == null)
				{
					designerAssemblyCache = Assembly.Load("DravoTec.Designer, Version=7.0.2664.18405");
				}
				if(designerAssemblyCache == null)
					return null;
				else
				{
					string dt = "DravoTec.Designer." + type;
					return designerAssemblyCache.GetType(dt);
				}
			}
			catch
			{
				return null;
			}
		}
	}
	/// <summary>
	/// Has no members. It can be applied only to properties.
	/// </summary>
	[AttributeUsage(System.AttributeTargets.Property)]
	public sealed class NoDocCollectionAttribute : Attribute
	{
		public NoDocCollectionAttribute()
		{
		}
	}
}
