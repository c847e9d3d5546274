/*
 * Static helpers that wire up a chart's commands. They create the shared command UI on demand,
 * load the command resources and initialize the collection, and fill an empty toolbar from fixed
 * id lists. They also add gallery-type commands under the gallery parent command at index 27, or
 * remove them. Adding and removing both set IgnoreDirty during the edit and then restore its
 * earlier value.
 */
using System.Drawing;
using System.Resources;

namespace DravoTec.WinForms.Internal
{
	internal static class ChartCommands
	{
		internal static bool IsBarVisible(IDockableBar bar)
		{
			if (bar == null)
			{
				return false;
			}
			return bar.Visible;
		}

		internal static Command GetGalleryCommand(ICommandCollection commands, Gallery gallery)
		{
			// Maps a gallery value to a command index; for example, gallery value 1 gives index
			// 41.
			return commands.GetCommandFromIndex((int)gallery - 1 + 41);
		}

		internal static void EnsureCommandUi()
		{
			if (CommandCollection.CmdUI == null)
			{
				CommandCollection.CmdUI = new CommandMenuUI();
			}
		}

		internal static void InitializeCommands(Chart chart, bool initBars, bool skipExtensions)
		{
			// CmdUI must exist before the collection is initialized.
			EnsureCommandUi();
			ResourceSet resources = chart.GetResourceSet("Tools.Commands", null);
			chart.InitCommandBars(initBars);
			CommandCollection commands = chart.Commands;
			((ICommandCollection)commands).Init(resources, 16, 29440, 30207, 29952, chart);
			chart.SetRepaintFlags(RepaintFlags.NeededInit);
			// Extension commands are added only when extensions are serialized and the caller has
			// not asked to skip them.
			if (chart.ShouldSerializeExtensions() && !skipExtensions)
			{
				chart.Extensions.InitCommands(commands);
			}
		}

		internal static void PopulateToolBar(ICommandCollection commands, IToolBar toolBar, bool compact, bool alternate)
		{
			int[] commandIds;
			// Compact mode uses five ids. The default and alternate lists share their first
			// eighteen entries and differ only in how they end.
			if (compact)
			{
				commandIds = new int[5]
				{
					29470,
					29457,
					29471,
					29458,
					29472
				};
			}
			else if (!alternate)
			{
				commandIds = new int[21]
				{
					29513,
					29457,
					29443,
					-1,
					29467,
					29517,
					29518,
					-1,
					29445,
					29521,
					29519,
					29520,
					29447,
					-1,
					29522,
					29466,
					29453,
					29456,
					29448,
					-1,
					29449
				};
			}
			else
			{
				commandIds = new int[19]
				{
					29513,
					29457,
					29443,
					-1,
					29467,
					29517,
					29518,
					-1,
					29445,
					29521,
					29519,
					29520,
					29447,
					-1,
					29522,
					29466,
					29453,
					29456,
					29553
				};
			}
			toolBar.Commands = commands;
			toolBar.Init(commandIds);
		}

		internal static void ConfigureToolBar(ICommandCollection commands, IToolBar toolBar, bool compact, bool alternate)
		{
			// Only an existing toolbar with no items is filled, so items already present are kept.
			if (toolBar != null && !toolBar.HasItems)
			{
				PopulateToolBar(commands, toolBar, compact, alternate);
			}
		}

		internal static void AddGalleryCommands(Chart chart, IGalleryType galleryType)
		{
			Bitmap bitmap = (Bitmap)galleryType.GetAttr(0, GalleryAttribute.GalleryBitmap, 0, null);
			// A gallery type without a bitmap adds no commands.
			if (bitmap != null)
			{
				string[] names = (string[])galleryType.GetAttr(0, GalleryAttribute.GalleryStrings, 0, null);
				int typeCount = (int)galleryType.GetAttr(0, GalleryAttribute.NumTypes, 0, null);
				CommandCollection commands = chart.Commands;
				ICommandCollection iCommandCollection = commands;
				bool ignoreDirty = iCommandCollection.IgnoreDirty;
				iCommandCollection.IgnoreDirty = true;
				// The returned index goes to the first type's command and each later type takes
				// the next one. The bitmap is disposed once appended.
				int imageIndex = commands.AppendImage(bitmap);
				bitmap.Dispose();
				Command galleryCommand = iCommandCollection.GetCommandFromIndex(27);
				// The reserved id is the first of typeCount consecutive ids; for example, 3 types
				// starting at 500 get 500, 501 and 502.
				int commandId = iCommandCollection.ReserveCommands(typeCount);
				int[] ids = new int[typeCount];
				for (int i = 0; i < typeCount; i++)
				{
					Command command = new Command(commandId);
					commands.Add(command);
					command.ImageIndex = imageIndex++;
					command.Text = names[i];
					// Records which gallery type and sub-index each new id stands for.
					chart.Extensions.AddGalleryCommand(commandId, galleryType, i);
					ids[i] = commandId;
					commandId++;
				}
				galleryCommand.SubCommands.AddRange(ids);
				iCommandCollection.IgnoreDirty = ignoreDirty;
			}
		}

		internal static void RemoveGalleryCommand(Chart chart, int commandId)
		{
			CommandCollection commands = chart.Commands;
			ICommandCollection iCommandCollection = commands;
			bool ignoreDirty = iCommandCollection.IgnoreDirty;
			iCommandCollection.IgnoreDirty = true;
			Command galleryCommand = iCommandCollection.GetCommandFromIndex(27);
			// An id missing from the sub-command list is tolerated, and the command is still
			// removed from the collection.
			int index = galleryCommand.SubCommands.IndexOf(commandId);
			if (index >= 0)
			{
				galleryCommand.SubCommands.RemoveAt(index);
			}
			iCommandCollection.Remove(commandId);
			iCommandCollection.IgnoreDirty = ignoreDirty;
		}
	}
}
