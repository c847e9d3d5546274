using System;
using System.Drawing;
using System.Security.Permissions;
using System.ComponentModel;
using DravoTec.WinForms.Adornments;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Visitors;

namespace DravoTec.WinForms {
    /// <summary>
    /// Holds the series, point and condition that a highlight applies to.
    /// </summary>
    public sealed class ConditionalHighlightAttributes : IPersistable {
        int series,
            point;

        HighlightCondition condition;

        /// <summary>
        /// Initialises a new instance of the <see cref="DravoTec.WinForms.ConditionalHighlightAttributes"/> class.
        /// </summary>
        public ConditionalHighlightAttributes() {
            // Both indices start at -3, the same value Serialize uses as their default, so a fresh
            // instance persists neither field.
            series =
            point = -3;
            condition = HighlightCondition.GreaterThan;
            }

        void IPersistable.Serialize(bool saving, IPersistBase storage) {
            // One method both reads and writes: the ref fields are filled when loading and written
            // when saving, with the third argument as the default.
            storage.Serialize("Series", ref series, -3);
            storage.Serialize("Point", ref point, -3);
            // The default passed here is None while the constructor sets GreaterThan, so the two
            // defaults differ.
            condition = (HighlightCondition)storage.Serialize("Condition", (Enum)condition, (Enum)HighlightCondition.None);
            }

        /// <summary>
        /// Gets or sets the series index that the highlight conditions apply to. 
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public int Series { get { return series; } set { series = value; } }
        /// <summary>
        /// Gets or sets the point index that the highlight will be applied to.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public int Point { get { return point; } set { point = value; } }
        /// <summary>
        /// Gets or sets the condition to highlight a point on.
        /// </summary>
        /// <value>A <see cref="DravoTec.WinForms.HighlightCondition"/> value enumerating possible conditions. The default is <see cref="DravoTec.WinForms.HighlightCondition.GreaterThan"/>.</value>
        [Browsable(false)]
        public HighlightCondition Condition { get { return condition; } set { condition = value; } }
        }
    }
