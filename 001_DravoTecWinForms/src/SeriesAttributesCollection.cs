namespace DravoTec.WinForms
{
	using System;
	using System.Drawing;
	using DravoTec.WinForms.Internal;
	using DravoTec.WinForms.Internal.Highlight;

	/// <summary>
	/// Represents a collection of series
	/// </summary>
	[Serializable]
	public sealed class SeriesAttributesCollection : LabelAwareCollection, IListPersist, ICollectionEditable, ILegendItemCollection, ILabelCollection
	{
		/// <summary>
		/// Creates an attribute collection
		/// </summary>
		public SeriesAttributesCollection()
			: this(null)
		{
		}

		internal SeriesAttributesCollection(IAmbient ambient)
			: base(ambient, true, RepaintFlags.SeriesStructure | RepaintFlags.AttributesStructure | RepaintFlags.AttributesContents)
		{
		}



		private class SeriesComparer : System.Collections.IComparer
		{
			#region IComparer Members

			public int Compare(object x, object y)
			{
				SeriesAttributes A = (SeriesAttributes)x;
				SeriesAttributes B = (SeriesAttributes)y;

				// Plain subtraction works here only while both indexes are small and non-negative,
				// so the difference cannot overflow.
				return (A.Series - B.Series);
			}

			#endregion
		}



		/// <summary>
		/// Creates a new item to be added to the collection
		/// </summary>
		/// <returns>A new series</returns>
		protected override object NewItem()
		{
			return new SeriesAttributes();
		}



		internal bool ApplyAttributeAt (int index, AttributesBase other)
		{
			// An index at or past Count has no item yet. The call reports false instead of growing
			// the collection.
			if (index >= Count)
				return false;

			return this[index].Apply (other);
		}
		
		internal SeriesAttributes TryGetItem (int ser)
		{
			if (ser < Count)
				return this[ser];
			else
				return null;
		}

		internal bool RemoveAttributeFromAll (AttributeCode code)
		{
			int n = 0;
            foreach (SeriesAttributes elem in this)
			{
                if (elem.RemoveAttribute(code))
					n++;
			}
			// True only when every series dropped the attribute. An empty collection also gives
			// true, because 0 == Count.
			return n == Count;
		}

		/// <summary>
		/// Prepares a series to be added to the collection
		/// </summary>
		/// <param name="item">The new series</param>
		/// <param name="index">The insertion position</param>
		protected override void PrepareItemBeforeAdding(object item, int index)
		{
			// An index of -1 means append, so the base class is given the position the item will
			// actually take.
			if (index == -1)
				index = Count;

			base.PrepareItemBeforeAdding(item, index);

			SeriesAttributes series = item as SeriesAttributes;
			if (series != null)
				series.PrepareAdd();
		}

		internal void LoadFromData (IData data)
		{
			//
			// count series in cache
			//
			int newCount = data.Series;
			int oldCount = Count;

			// Grows or shrinks the collection so it holds exactly data.Series items. Existing
			// items keep their settings, and only the tail is added or removed.
			if (newCount == oldCount)
				return;

			if (newCount > oldCount)
			{
				//
				// Add more series to the collection
				//
				for (int i=oldCount;i<newCount;Add(NewItem()),i++);
			}
			else
				//
				// Remove dead series from the collection
				//
				for (int i=newCount;i<oldCount;RemoveAt(newCount),i++);
		}

		internal void RemoveAndShiftPositions (int ser)
		{
			// Count is read before the removal, so the loop walks the oldCount - 1 items that remain
			// from ser onward. Each one moves down one slot and its indexes are shifted to match.
			int oldCount = Count;
			RemoveAt(ser);
			for (int i=ser;i<oldCount-1;i++)
			{
				this[i].OriginalPosition -= 1;
				this[i].Series -= 1;
			}
		}

		#region IEditable Members

		void ICollectionEditable.EndEdit()
		{
			// At design time the random sample data is kept at the same number of series as the
			// collection.
			if (Ambient.DesignMode)
				((Chart)Ambient).RandomData.Series = Count;
		}

		#endregion

		/// <summary>
		/// Adds range of series to the listing
		/// </summary>
		/// <param name="array">An array of series</param>
		public void AddRange(SeriesAttributes[] array)
		{
			base.AddRange (array);
		}

		/// <summary>
		/// Adds a series to the listing
		/// </summary>
		/// <param name="series">A SeriesAttributes object</param>
		public void Add(SeriesAttributes series)
		{
			base.Add(series);
		}

		/// <summary>
		/// Inserts a series at a specified index
		/// </summary>
		/// <param name="index">The insertion position</param>
		/// <param name="item">The series</param>
		public void Insert(int index, SeriesAttributes item)
		{
			base.Insert (index, item);
			Repaint (RepaintFlags.ChartRebuild);
		}

		/// <summary>
		/// Removes a series from the listing
		/// </summary>
		/// <param name="index">The removal position</param>
		public override void RemoveAt(int index)
		{
			base.RemoveAt(index);
			Repaint (RepaintFlags.ChartRebuild);
		}

		/// <summary>
		/// Removes a series from the listing
		/// </summary>
		/// <param name="item">The series</param>
		public void Remove(SeriesAttributes item)
		{
			base.Remove(item);
			Repaint (RepaintFlags.ChartRebuild);
		}

		/// <summary>
		/// Copies the contents from the specified item
		/// </summary>
		/// <param name="items">The other item</param>
		/// <param name="index">The item index</param>
		public void CopyTo(SeriesAttributes[] items, int index)
		{
			base.CopyTo (items, index);
		}

		/// <summary>
		/// Sets the series drawing order to original position
		/// </summary>
		public void ResetOrder()
		{
			Sort (new SeriesComparer());
			Repaint (RepaintFlags.ChartRebuild);
		}



		int IListPersist.GetIndexes(out String[] indexes)
		{
			indexes = new string[] { "index" };
			return 1;
		}

		void IListPersist.SetItem (int[] indices, object item)
		{
			// Persisted items are only ever appended. The indices argument is ignored, so load
			// order decides each item's position.
			Add (item);
		}

		void IListPersist.EnumeratedItemToIndex (object item, out int[] indices, out object indexedValue)
		{
			indices = new int[1];

            indexedValue = item;

			if (item != null)
				indices[0] = ((SeriesAttributes)item).Series;
		}

		object IListPersist.ItemFromIndex (int[] indices)
		{
			// This grows the collection by a single item. An index more than one past the end
			// still fails when it is looked up on the next line.
			if (indices[0] >= Count)
				Add (new SeriesAttributes());
			
			return this[indices[0]];
		}


		#region ILegendItemCollection Members

		bool ILegendItemCollection.ShowInLegend
		{
			get	{ return (Ambient.GlobalAttributes.typeProp & (GalleryProp.OneSeries|GalleryProp.CustomLegend)) == 0 && !Ambient.GlobalAttributes.IsFlag (AttributesFlags.EachBar); }
		}

		int ILegendItemCollection.CountVisible()
		{
			//
			// Simple implementation for a collection with texts
			//
			ScaleInfoBase sci = Ambient.ScaleInfo;
			if (HasLegends)
			{
				int numSeries = ((ILabelCollection)this).CountNotEmpty;
				bool different = (numSeries != this.Count);
				if (different)
				{
					// The scan below is needed only when some series are hidden or the collection
					// size differs from the scale's series count. Otherwise the number of
					// non-empty texts is already the answer.
					if (sci.m_visibleSeriesCount != sci.m_seriesCount || this.Count != sci.m_seriesCount)
					{
						int visibleSeries = sci.m_visibleSeriesCount;
						int istart = sci.m_firstSeries, last = sci.m_lastSeries;
						// The loop runs through last inclusive, so every series in the range is
						// checked for empty text.
						for (int i=istart; i!=last+sci.m_seriesSign;i+=sci.m_seriesSign)
						{
							if (String.IsNullOrEmpty (this[i].Text))
								visibleSeries -= 1;
						}
						return visibleSeries;
					}
					return numSeries;
				}
				return sci.m_visibleSeriesCount;
			}
			else
			{
				return sci.m_visibleSeriesCount;
			}
		}

		bool ILegendItemCollection.HasKeyLegends
		{
			get	{ return false; }
		}

		bool ILegendItemCollection.DrawLine(PaintMarkBase pm)
		{
			return ((pm.m_dwTypeProp & GalleryProp.NeedPen) != 0 
				&& !(pm.IsFlag(AttributesFlags.Show3D))); 
		}

		void ILegendItemCollection.BeforeLoop(PaintMarkBase pm, bool bRight, bool bCounter, ref bool bStackedUpsideDown)
		{
			// The collection is resized to match the data before any index is used, so this[i]
			// stays in range during the legend loop.
			LoadFromData(Ambient.ScaleInfo.m_data);
			
			if (bCounter)
			{
				if (pm.m_attributesThis.stacked != 0 || pm.m_scaleInfo.m_bHorizontal)
					bRight = !bRight;
			}

			if (bRight)
			{
				pm.m_firstSeries = pm.m_scaleInfo.m_seriesCount - 1;
				pm.m_lastSeries = 0;
				pm.m_seriesSign = -1;
			}
			else
			{
				pm.m_firstSeries = 0;
				pm.m_lastSeries = pm.m_scaleInfo.m_seriesCount - 1;
				pm.m_seriesSign = 1;
			}

			// Starts one step before the first series because GetNextSeriesText advances before
			// reading. With sign -1 and 4 series, this starts at 4, then reads 3.
			pm.m_currentSeries = pm.m_firstSeries - pm.m_seriesSign;
			pm.m_currentPoint = -1;
		}

		void ILegendItemCollection.AfterLoop(PaintMarkBase pm)
		{
		}

		bool ILegendItemCollection.NextItem(PaintMarkBase pm, bool bRight, out string strText_, out string strBodyKey, out ILegendBoxItem iter, out int virtualIndex)
		{
			strText_ = null;
			strBodyKey = null;
			iter = null;
			virtualIndex = -1;

			if (pm.m_currentSeries == pm.m_lastSeries)
				return false;

			bool reachedEnd;

			strBodyKey = GetNextSeriesText (ref pm.m_currentSeries, pm.m_seriesSign<0, bRight, pm.m_lastSeries, out reachedEnd);

			if (reachedEnd)
				return false;

			virtualIndex = pm.m_currentSeries;
			iter = this[pm.m_currentSeries];

			// When only detecting, the item is located without selecting the series or creating
			// drawing objects.
			if (pm.m_bDetecting)
				return true;

			pm.SelectSeries(pm.m_currentSeries);

			// Galleries without markers, and 3D galleries other than scatter, show a rectangle as
			// their legend marker.
			if ((pm.m_dwTypeProp & GalleryProp.Marker) == 0)
				pm.m_attributesThis.markerShape = MarkerShape.Rect;
			else if (pm.IsFlag (AttributesFlags.Show3D) && pm.m_attributesThis.gallery != Gallery.Scatter)
				pm.m_attributesThis.markerShape = MarkerShape.Rect;

			pm.CreateGDIObjects(false);

			return true;
		}

		Size ILegendItemCollection.GetTextExtent(IGraphicsEx g, Font font, out bool useLabels, out Size spotSize)
		{
			spotSize = Size.Empty;
			if (HasLegends)
			{
				return ((ILabelCollection)this).GetTextExtent(g, font, true, out useLabels);
			}
			else
			{
				useLabels = true;
				string strFormat = Ambient.GetStringFromTable("LegMask.Series");
				// Without any series texts, the extent is measured on the generated label built
				// from Count, which stands in for the longest label.
				return g.MeasureString(String.Format(Ambient.Culture, strFormat, this.Count), font).ToSize();
			}
		}

		bool ILegendItemCollection.GetHighlightArgs(Chart chart, int virtualIndex, HighlightEventArgs ev)
		{
			ev.Resolver = new SeriesPointResolver(chart, virtualIndex, -1);
			return true;
		}

		ILabelCollection ILegendItemCollection.Labels
		{
			get { return (ILabelCollection)this; }
		}

		#endregion

		private bool HasLegends
		{
			get { return ((ILabelCollection)this).CountNotEmpty != 0; }
		}

		void ILabelCollection.Clear()
		{
			ClearText();
		}

		private string GetNextSeriesText(ref int currentSeries, bool needSign, bool bRight, int last, out bool reachedEnd)
		{
			int sgn = needSign ? -1 : 1;
			string text;
			reachedEnd = false;

			do
			{
				// Hidden series are skipped only when bRight is false. Reaching last with no
				// visible series found sets reachedEnd.
				if (currentSeries == last)
				{
					reachedEnd = true;
					return null;
				}

				currentSeries += sgn;
				text = this[currentSeries].Text;
			}
			while (!bRight && !this[currentSeries].Visible);

			if (!HasLegends)
			{
				String format = Ambient.GetStringFromTable("LegMask.Series");
				// Without any series texts, the label is built from a one-based original position.
				// A series first drawn at position 0 shows the number 1.
				text = String.Format(Ambient.Culture, format, this[currentSeries].OriginalPosition + 1);
			}

			return text;
		}

		/// <summary>
		/// Indicates whether the current object is equal to another object of the same type.
		/// </summary>
		/// <param name="obj">An object to compare with this object</param>
		/// <returns>Whether the two are equal</returns>
		public override bool Equals(object obj)
		{
			// Any two instances compare equal, and the hash code matches that rule. Contents play
			// no part.
			return obj != null && GetType().Equals(obj.GetType());
		}

		/// <summary>
		/// Serves as a hash function for a particular type.
		/// </summary>
		/// <returns>A hash code for the current object</returns>
		public override int GetHashCode()
		{
			return GetType().GetHashCode();
		}

		/// <summary>
		/// Returns a string that represents the current object
		/// </summary>
		/// <returns>A string that represents the current object</returns>
		public override string ToString()
		{
			return "Series Attributes";
		}

		/// <summary>
		/// Represents the series object at the given index
		/// </summary>
		public SeriesAttributes this[int index]
		{
			get { return (SeriesAttributes)base[index]; }
		}

		/// <summary>
		/// Clears the series texts
		/// </summary>
		public void ClearText()
		{
			RemoveAttributeFromAll (AttributeCode.Text);
			ClearCount();
		}
	}
}
