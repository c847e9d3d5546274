/*
 * Keeps a chart's items in an ordered list and prepares each item before it is stored. Preparing
 * hands the item the ambient, its position and this collection, when the item implements the
 * matching interface. Insert, RemoveAt and Sort renumber the items after the changed position so
 * that each stored index matches the item's place. Most changes then ask the ambient to repaint
 * with the flags given at construction. Items are disposed on removal and on Dispose only when the
 * collection owns them. Legend labels come from items that are PointAttributes and feed the label
 * count, the empty test and the text extent.
 */
using System;
using System.Collections;
using System.Drawing;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// Base of the chart's item collections (series, custom grid lines...): keeps the items in
	/// order, hands each new item the ambient, its index and this collection, and repaints the
	/// chart with the collection's repaint flags after a change.
	/// </summary>
	public abstract class LabelAwareCollection : MarshalByRefObject, IList, ILabelCollection, IDisposable
	{
		readonly ArrayList items = new ArrayList();
		IAmbient ambient;
		readonly bool ownsItems;
		readonly RepaintFlags repaintFlags;

		protected LabelAwareCollection(IAmbient ambient, bool ownsItems, RepaintFlags repaintFlags)
		{
			this.ambient = ambient;
			this.ownsItems = ownsItems;
			this.repaintFlags = repaintFlags;
		}

		internal IAmbient Ambient { get { return ambient; } }

		public int Count { get { return items.Count; } }

		public object this[int index]
		{
			get { return items[index]; }
			// The item being replaced is not disposed. The new item is prepared with the index it
			// takes over.
			set { PrepareItemBeforeAdding(value, index); items[index] = value; Repaint(repaintFlags); }
		}

		/// <summary>
		/// Returns null unless a subclass overrides it.
		/// </summary>
		protected virtual object NewItem() { return null; }

		/// <summary>Ties the item to the chart and to this collection before it is stored.</summary>
		protected virtual void PrepareItemBeforeAdding(object item, int index)
		{
			// Null is rejected, so Add, AddRange, Insert and the indexer setter throw
			// ArgumentNullException before anything is stored.
			if (item == null)
				throw new ArgumentNullException("item");
			IRequiresAmbient ra = item as IRequiresAmbient;
			// With no ambient yet, this step is skipped; SetAmbient passes the ambient to items
			// that are already stored.
			if (ra != null && ambient != null)
				ra.SetAmbient(ambient);
			IRequiresIndex ri = item as IRequiresIndex;
			if (ri != null)
				ri.SetIndex(index);
			ILabelOwner lo = item as ILabelOwner;
			if (lo != null)
				lo.SetCollection(this as ILabelCollection2);
		}

		/// <summary>
		/// Renumbers each item from the given position to the end. For example, after removing
		/// position 1 of four items, the old items 2 and 3 are renumbered to 1 and 2.
		/// </summary>
		void Reindex(int from)
		{
			for (int i = from; i < items.Count; i++) {
				IRequiresIndex ri = items[i] as IRequiresIndex;
				if (ri != null)
					ri.SetIndex(i);
			}
		}

		public int Add(object item)
		{
			// Count before the add is the position the item will take.
			PrepareItemBeforeAdding(item, items.Count);
			int i = items.Add(item);
			Repaint(repaintFlags);
			return i;
		}

		public void AddRange(Array array)
		{
			// Repaints only once, after the whole array. If an element fails preparation, the
			// elements before it stay stored and no repaint happens.
			foreach (object o in array) {
				PrepareItemBeforeAdding(o, items.Count);
				items.Add(o);
			}
			Repaint(repaintFlags);
		}

		public void Insert(int index, object item)
		{
			PrepareItemBeforeAdding(item, index);
			items.Insert(index, item);
			// Items from index onward have shifted up by one, so their stored indices are updated.
			Reindex(index);
			Repaint(repaintFlags);
		}

		public virtual void RemoveAt(int index)
		{
			object o = items[index];
			items.RemoveAt(index);
			// The item is removed before it is disposed, so disposal code no longer finds it in
			// the list.
			if (ownsItems && o is IDisposable)
				((IDisposable)o).Dispose();
			Reindex(index);
			Repaint(repaintFlags);
		}

		public void Remove(object item)
		{
			int i = items.IndexOf(item);
			if (i >= 0)
				RemoveAt(i);
		}

		public void Clear()
		{
			// Removing from the end keeps each remaining index valid. Each RemoveAt still disposes
			// its item and repaints, so n items cause n repaints.
			for (int i = items.Count - 1; i >= 0; i--)
				RemoveAt(i);
		}

		/// <summary>Drops the items without disposing them or repainting.</summary>
		internal void ClearCount() { items.Clear(); }

		public bool Contains(object item) { return items.Contains(item); }
		public int IndexOf(object item) { return items.IndexOf(item); }
		public void CopyTo(Array array, int index) { items.CopyTo(array, index); }
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }

		public void Sort(IComparer comparer)
		{
			items.Sort(comparer);
			// Sorting can move any item, so every index is renumbered from 0.
			Reindex(0);
			Repaint(repaintFlags);
		}

		/// <summary>
		/// Replaces the ambient for later changes and pushes it to every stored item. Indices and
		/// collection links are left as they are.
		/// </summary>
		internal void SetAmbient(IAmbient ambient)
		{
			this.ambient = ambient;
			foreach (object o in items) {
				IRequiresAmbient ra = o as IRequiresAmbient;
				if (ra != null)
					ra.SetAmbient(ambient);
			}
		}

		internal void Repaint(RepaintFlags flags)
		{
			// Repaints are skipped while the collection has no ambient.
			if (ambient != null)
				ambient.Repaint(flags);
		}

		/// <summary>The label an item shows in the legend, or null.</summary>
		protected virtual string GetLabel(int index)
		{
			// Only PointAttributes items have a label, their Text. Any other item counts as having
			// none.
			PointAttributes pa = items[index] as PointAttributes;
			return pa != null ? pa.Text : null;
		}

		public int CountNotEmpty
		{
			get {
				int n = 0;
				for (int i = 0; i < items.Count; i++)
					if (!string.IsNullOrEmpty(GetLabel(i)))
						n++;
				return n;
			}
		}

		/// <summary>
		/// True when no item has a non-empty label, even if the collection holds items.
		/// </summary>
		public bool IsEmpty { get { return CountNotEmpty == 0; } }

		/// <summary>The size of the widest and tallest label; fixedWidth is false since labels vary.</summary>
		public Size GetTextExtent(IGraphicsEx graphics, Font font, bool labelsOnly, out bool fixedWidth)
		{
			// Width and height are maxima taken separately over the non-empty labels. For example,
			// labels measuring 20×13 and 34×15 give 34×15. With no labels the result is
			// Size.Empty.
			fixedWidth = false;
			Size size = Size.Empty;
			for (int i = 0; i < items.Count; i++) {
				string text = GetLabel(i);
				if (string.IsNullOrEmpty(text))
					continue;
				Size sz = graphics.MeasureString(text, font).ToSize();
				size.Width = Math.Max(size.Width, sz.Width);
				size.Height = Math.Max(size.Height, sz.Height);
			}
			return size;
		}

		/// <summary>
		/// An index outside the list returns null instead of throwing.
		/// </summary>
		string ILabelCollection.this[int index] { get { return index >= 0 && index < items.Count ? GetLabel(index) : null; } }
		void ILabelCollection.Clear() { Clear(); }

		/// <summary>Disposes the items the collection owns.</summary>
		public virtual void Dispose()
		{
			// The list is not cleared, so the disposed items stay in the collection.
			if (ownsItems)
				foreach (object o in items) {
					IDisposable d = o as IDisposable;
					if (d != null)
						d.Dispose();
				}
		}

		bool IList.IsReadOnly { get { return false; } }
		bool IList.IsFixedSize { get { return false; } }
		bool ICollection.IsSynchronized { get { return false; } }
		object ICollection.SyncRoot { get { return items.SyncRoot; } }
	}
}
