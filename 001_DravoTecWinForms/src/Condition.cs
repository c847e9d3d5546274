/*
 * Tests whether a data point falls in a range and applies point attributes to the points that
 * match. Condition holds From and To bounds over a chosen DataElement. Each bound is inclusive
 * unless marked open; Inverse flips the result and Active switches the test off. Every setter
 * reports to an IConditionOwner. ConditionalAttributes pairs point attributes with one Condition
 * and an optional series filter. Its MatchesData passes a point only when both agree. A condition
 * change reaches ConditionalAttributes.ConditionChanged, which requests a series repaint and, in
 * design mode, makes the owning collection recalculate.
 */
using DravoTec.WinForms.Internal;
using System;
using System.ComponentModel;
using System.Drawing;

namespace DravoTec.WinForms
{
	/// <include file='doc.xml' path='doc/class[@name="Condition"]/*' />
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class Condition: MarshalByRefObject, IPersistable
	{
		#region Code

		/// <include file='doc.xml' path='doc/ctor[@name="Condition.Condition"]/*' />
		public Condition()
			: this(double.NegativeInfinity, double.PositiveInfinity)
		{
		}

		/// <exclude />
		internal Condition(double from, double to)
		{
			// The public default passes negative and positive infinity with closed ends, so every
			// finite value passes.
			this.fromValue = from;
			this.toValue = to;
			this.active = true;
			this.element = DataElement.YValue;
		}


		/// <summary>
		/// Used by the lazy Condition getter so edits made through the property notify the owner.
		/// </summary>
		internal Condition(IConditionOwner owner)
			: this()
		{
			this.owner = owner;
		}

        void IPersistable.Serialize(bool save, IPersistBase pb)
		{
            // The defaults given here match the constructor's initial values.
            pb.Serialize("From", ref this.fromValue, double.NegativeInfinity);
            pb.Serialize("To", ref this.toValue, double.PositiveInfinity);
            pb.Serialize("FromOpen", ref this.fromOpen, false);
            pb.Serialize("ToOpen", ref this.toOpen, false);
            pb.Serialize("Inverse", ref this.inverse, false);
            pb.Serialize("Active", ref this.active, true);
            // DataElement goes through the object-returning overload and is cast back, unlike the
            // ref overloads above.
            this.element = (DataElement)pb.Serialize("DataElement", element, DataElement.YValue);
		}

		#endregion

		#region IPersistable methods

		/// <exclude />
		public override string ToString()
		{
			return "Condition";
		}

		#endregion
        /// <include file='doc.xml' path='doc/prop[@name="Condition.From"]/*' />
        [DefaultValue(double.NegativeInfinity)]
        [NotifyParentProperty(true)]
        [SfxDescription("Condition.From")]
        public double From
        {
            get
            {
                return fromValue;
            }
            set
            {
                // Setters do not compare old and new values; every assignment notifies the owner.
                fromValue = value;
                Changed();
            }
        }

        /// <include file='doc.xml' path='doc/prop[@name="Condition.FromOpen"]/*' />
        [SfxDescription("Condition.FromOpen")]
        [DefaultValue(false)]
        [NotifyParentProperty(true)]
        public bool FromOpen
        {
            get
            {
                return fromOpen;
            }
            set
            {
                fromOpen = value;
                Changed();
            }
        }

        /// <include file='doc.xml' path='doc/prop[@name="Condition.To"]/*' />
        [NotifyParentProperty(true)]
        [DefaultValue(double.PositiveInfinity)]
		[SfxDescription("Condition.To")]
		public double To
		{
			get
			{
				return toValue;
			}
			set
			{
				toValue = value;
				Changed();
			}
		}

		/// <include file='doc.xml' path='doc/prop[@name="Condition.ToOpen"]/*' />
		[SfxDescription("Condition.ToOpen")]
		[DefaultValue(false)]
		[NotifyParentProperty(true)]
		public bool ToOpen
		{
			get
			{
				return toOpen;
			}
			set
			{
				toOpen = value;
				Changed();
			}
		}

		/// <include file='doc.xml' path='doc/prop[@name="Condition.Inverse"]/*' />
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		[SfxDescription("Condition.Inverse")]
		public bool Inverse
		{
			get
			{
				return inverse;
			}
			set
			{
				inverse = value;
				Changed();
			}
		}

		/// <include file='doc.xml' path='doc/prop[@name="Condition.Active"]/*' />
		[SfxDescription("Condition.Active")]
		[DefaultValue(true)]
		[NotifyParentProperty(true)]
		public bool Active
		{
			get
			{
				return active;
			}
			set
			{
				active = value;
				Changed();
			}
		}

		/// <include file='doc.xml' path='doc/prop[@name="Condition.DataElement"]/*' />
		[NotifyParentProperty(true)]
		[DefaultValue(DataElement.YValue)]
		[SfxDescription("Condition.DataElement")]
		public DataElement DataElement
		{
			get
			{
				return element;
			}
			set
			{
				element = value;
				Changed();
			}
		}

		/// <include file='doc.xml' path='doc/method[@name="Condition.Evaluate"]/*' />
		public bool Evaluate(double value)
		{
			bool failFrom;
			bool failTo;


			// With From 10, value 10 passes a closed bound but fails when FromOpen; comparisons
			// with NaN are all false, so NaN never fails either bound.
			if (fromOpen)
				failFrom = value <= fromValue;
			else
				failFrom = value < fromValue;

			// With To 20 and value 25, failTo is true: a normal range rejects it, while Inverse
			// accepts it; value 15 is accepted normally and rejected when inverse.
			if (this.toOpen)
				failTo = value >= this.toValue;
			else
				failTo = value > this.toValue;

			//failFrom = true means (for normal range): range test failed (value too low)
			if (inverse == false)
				return failFrom == false && failTo == false;
			else // inverse
				return failFrom == true || failTo == true; 
		}

        void Changed()
        {
            // Without an owner, changes are only stored.
            if (owner != null)
                owner.ConditionChanged();
        }
		/// <exclude />
		internal bool MatchesData(IData data, int series, int serPoint)
		{
			IDataArray dataArray;
			double value;
			DataElement element;


			// An inactive condition never matches, whatever Inverse says.
			if (active == false)
				return false;

			value = double.NaN;
			element = this.element;
			switch (element)
			{
				// When the X array has no data the point's one-based position stands in, so point
				// index 4 is tested as 5.
				case DataElement.XValue:
					dataArray = data.X;
					value = serPoint + 1;
					break;
				case DataElement.YValue:
					dataArray = data.Y;
					break;
				// IniValue and any other element read YFrom, with NaN kept as the fallback.
				case DataElement.IniValue:
				default:
					dataArray = data.YFrom;
					break;
			}

			// Stored data always takes precedence over the positional fallback.
			if (dataArray.HasData)
			{
				value = dataArray[series, serPoint];
				return Evaluate(value);
			}
			// Without stored Y or YFrom data the value stays NaN. The point is rejected here,
			// because Evaluate would accept NaN in a normal range.
			if (double.IsNaN(value))
				return false;
			return Evaluate(value);
		}

		private double fromValue;
		private double toValue;
		private bool fromOpen;
		private bool toOpen;
		private bool inverse;
		private bool active;
		private DataElement element;
	
		/// <summary>
		/// Internal so ConditionalAttributes can link or relink itself after construction or
		/// loading.
		/// </summary>
		internal IConditionOwner owner;
	}

	/// <include file='doc.xml' path='doc/class[@name="ConditionalAttributes"]/*' />
	[TypeConverter(typeof(InstanceDescriptorConverter))]
	public class ConditionalAttributes: PointAttributes, IPersistable, IConditionOwner, ILegendItem, IRequiresIndex, ILabelOwner
	{
		#region Code
        /// <include file='doc.xml' path='doc/ctor[@name="ConditionalAttributes.ConditionalAttributes"]/*' />
		public ConditionalAttributes()
		{
			// Minus one means the attributes apply to points in every series.
			series = -1;
		}

        /// <include file='doc.xml' path='doc/ctor[@name="ConditionalAttributes.ConditionalAttributes(System.Double,System.Double,System.Drawing.Color)"]/*' />
		public ConditionalAttributes(double from, double to, Color color)
			: this()
		{
			// Linking the owner lets later edits to the condition trigger ConditionChanged.
			this.condition = new Condition(from, to);
			this.condition.owner = this;
			Color = color;
		}

		void IPersistable.Serialize(bool save, IPersistBase pb)
		{
			SerializeAttributes(save, pb);
			pb.Serialize("Series", ref series, -1);

			// Reattached on load so edits to the loaded condition notify this object.
			condition = (Condition)pb.Serialize("Condition", condition, "Condition", ObjFlags.Unspecified);
			if (!save && condition != null) // loading
				condition.owner = this;
		}

		/// <summary>
		/// The label collection is kept for SetLabel and for the recalculation in RecalculateOwner.
		/// </summary>
		void ILabelOwner.SetCollection(ILabelCollection2 owner)
		{
            this.owner = owner;
        }

		void IConditionOwner.ConditionChanged()
		{
            // The owning collection is recalculated only in design mode; the series repaint is
            // requested in every case.
            if (Ambient != null && Ambient.DesignMode)
                RecalculateOwner();
			base.NotifyChanged(RepaintFlags.UpdateSeries);
		}

		PointAttributes ILegendItem.Attributes
		{
			get
			{
				return this;
			}
		}

		void IRequiresIndex.SetIndex(int index)
		{
			// The assigned position doubles as the label slot used when Text is set.
			paletteIndex = index;
		}

		private void RecalculateOwner()
		{
            // The owner is cast to ConditionalAttributesCollection; any other ILabelCollection2
            // would raise InvalidCastException.
            if (owner != null)
				((ConditionalAttributesCollection)owner).Recalculate();
		}
		#endregion

		#region Protected methods

		/// <exclude />
		protected internal override bool SetAttribute(AttributeCode attributeCode, object attributeValue)
		{
			// Text is also written to the owner's label at paletteIndex before the base stores it;
			// the value must be a string or null.
			if (attributeCode == AttributeCode.Text)
			{
                if (owner != null)
				    owner.SetLabel(paletteIndex, (string)attributeValue);
			}
			return base.SetAttribute(attributeCode, attributeValue);
		}
		#endregion
		#region Internal methods

		/// <exclude />
		internal bool MatchesData(IData data, int seriesIndex, int pointIndex)
		{
			// With Series 2, points of series 1 are rejected before the condition is consulted.
			if (series != -1 && series != seriesIndex)
				return false;
			// With no condition object the attributes match nothing, although reading the
			// Condition property creates one.
			if (condition != null && condition.MatchesData(data, seriesIndex, pointIndex))
			{
				return true;
			}
			return false;
		}

		#endregion

		#region Public properties

		/// <include file='doc.xml' path='doc/prop[@name="ConditionalAttributes.Condition"]/*' />
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[SfxDescription("ConditionalAttributes.Condition")]
		public Condition Condition
		{
			get
			{
				// Created lazily with the infinite default range and linked back to this object.
				if (this.condition == null)
					condition = new Condition(this);
				return condition;
			}
		}

		/// <include file='doc.xml' path='doc/prop[@name="ConditionalAttributes.Series"]/*' />
		[NotifyParentProperty(true)]
		[TypeConverter(typeof(SeriesIndexConverter))]
		[DefaultValue(-1)]
		[SfxDescription("ConditionalAttributes.Series")]
		public int Series
		{
			get
			{
				return series;
			}
			set
			{
				// Both this field and the base Series are set, then the collection recalculates.
				series = value;
				base.Series = value;
				RecalculateOwner();
			}
		}

		/// <exclude />
		public override string ToString()
		{
			// Shows the attribute's Text, for example in designer lists.
			return this.Text;
		}

		#endregion

		private ILabelCollection2 owner;
		private int series;
		private Condition condition;
		private int paletteIndex;
	}
}
