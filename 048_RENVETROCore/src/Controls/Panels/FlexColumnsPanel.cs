using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace RENVETRO.Core.Controls.Panels;

public partial class FlexColumnsPanel : Panel
{
    private readonly struct LayoutParams
    {
        public readonly double ColumnSpacing;
        public readonly double RowSpacing;
        public readonly int MaxCols;
        public readonly double MinColumnWidth;
        public readonly double MaxColumnWidth;
        public readonly FlexColumnAlignment ColumnAlignment;

        public LayoutParams(FlexColumnsPanel panel)
        {
            ColumnSpacing = panel.ColumnSpacing;
            RowSpacing = panel.RowSpacing;
            MaxCols = Math.Max(1, panel.MaxColumns);
            MinColumnWidth = panel.MinColumnWidth;
            MaxColumnWidth = panel.MaxColumnWidth;
            ColumnAlignment = panel.ColumnAlignment;
        }
    }

    // === Layout state ===
    private double _lastArrangeWidth;
    private double _lastMeasureWidth;
    private double _lastMeasuredHeight;
    private int _invalidateMeasureRetries;
    private const int MaxConsecutiveInvalidations = 2;
    private int _consecutiveWidthMismatchedArranges;
    private const int MaxConsecutiveWidthMismatchedArranges = 3;
    private const int StackAllocColumnCap = 32;

    // === Measure state cache for row-first arrange-only path ===
    private bool _rowFirstHeightsValid;

    // === Cached column-first state from last measure pass ===
    private bool _columnFirstResultsValid;
    private int _columnFirstCachedColumns;
    private int _columnFirstCachedCount;

    // === Column count stabilization ===
    // Tracks the natural per-item width (max item width across children) measured at
    // infinite column width. Drives column count resolution: floor(avail / (naturalPerColumn + spacing)).
    private double _naturalPerColumn = -1;

    private readonly RowHeightTracker _rowHeightsBuffer = new();
    private readonly List<UIElement> _visibleChildrenBuffer = [];
    private double[] _columnFirstHeights = [];
    private int[] _columnFirstAssignments = [];

    public static readonly DependencyProperty MaxColumnsProperty =
        DependencyProperty.Register(nameof(MaxColumns), typeof(int), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(2, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty ColumnSpacingProperty =
        DependencyProperty.Register(nameof(ColumnSpacing), typeof(double), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty RowSpacingProperty =
        DependencyProperty.Register(nameof(RowSpacing), typeof(double), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty ColumnAlignmentProperty =
        DependencyProperty.Register(nameof(ColumnAlignment), typeof(FlexColumnAlignment), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(FlexColumnAlignment.Left, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty MinColumnWidthProperty =
        DependencyProperty.Register(nameof(MinColumnWidth), typeof(double), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty MaxColumnWidthProperty =
        DependencyProperty.Register(nameof(MaxColumnWidth), typeof(double), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty FillDirectionProperty =
        DependencyProperty.Register(nameof(FillDirection), typeof(FlexFillDirection), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(FlexFillDirection.Row, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public static readonly DependencyProperty ColumnSpanProperty =
        DependencyProperty.RegisterAttached("ColumnSpan", typeof(int), typeof(FlexColumnsPanel),
            new FrameworkPropertyMetadata(1, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public FlexColumnsPanel()
    {
        ClipToBounds = true;
        IsVisibleChanged += OnIsVisibleChanged;
    }

    private void OnIsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
    {
        if (e.NewValue is true)
        {
            _invalidateMeasureRetries = 0;
            _consecutiveWidthMismatchedArranges = 0;
            _rowFirstHeightsValid = false;
            _columnFirstResultsValid = false;
            InvalidateMeasure();
        }
    }

    /// <summary>
    /// Returns the nearest visual ancestor that has Visibility == Collapsed, or null
    /// if no ancestor is collapsed. Used to bail out of Measure/Arrange early when an
    /// entire subtree is hidden — cheaper than letting every child recurse Measure(zero)
    /// every frame and avoids the bind-measure-hide race entirely.
    /// </summary>
    private DependencyObject? FindCollapsedAncestor()
    {
        for (DependencyObject? ancestor = VisualTreeHelper.GetParent(this); ancestor != null; ancestor = VisualTreeHelper.GetParent(ancestor))
        {
            if (ancestor is UIElement element && element.Visibility == Visibility.Collapsed)
                return ancestor;
        }

        return null;
    }

    public static int GetColumnSpan(DependencyObject element) => (int)element.GetValue(ColumnSpanProperty);
    public static void SetColumnSpan(DependencyObject element, int value) => element.SetValue(ColumnSpanProperty, value);

    public int MaxColumns
    {
        get => (int)GetValue(MaxColumnsProperty);
        set => SetValue(MaxColumnsProperty, value);
    }

    public double ColumnSpacing
    {
        get => (double)GetValue(ColumnSpacingProperty);
        set => SetValue(ColumnSpacingProperty, value);
    }

    public double RowSpacing
    {
        get => (double)GetValue(RowSpacingProperty);
        set => SetValue(RowSpacingProperty, value);
    }

    public FlexColumnAlignment ColumnAlignment
    {
        get => (FlexColumnAlignment)GetValue(ColumnAlignmentProperty);
        set => SetValue(ColumnAlignmentProperty, value);
    }

    public double MinColumnWidth
    {
        get => (double)GetValue(MinColumnWidthProperty);
        set => SetValue(MinColumnWidthProperty, value);
    }

    public double MaxColumnWidth
    {
        get => (double)GetValue(MaxColumnWidthProperty);
        set => SetValue(MaxColumnWidthProperty, value);
    }

    public FlexFillDirection FillDirection
    {
        get => (FlexFillDirection)GetValue(FillDirectionProperty);
        set => SetValue(FillDirectionProperty, value);
    }

    // === MEASURE/ARRANGE ===

    protected override Size MeasureOverride(Size availableSize)
    {
        if (FindCollapsedAncestor() != null)
            return new Size(0, 0);

        Size measureSize = availableSize;

        // Use last arrange width when rows don't stabilize
        if (_consecutiveWidthMismatchedArranges > MaxConsecutiveWidthMismatchedArranges &&
            _lastArrangeWidth > 0 && Math.Abs(_lastArrangeWidth - availableSize.Width) > 0.5)
        {
            measureSize = new Size(_lastArrangeWidth, availableSize.Height);
        }

        LayoutParams p = new(this);

        return FillDirection == FlexFillDirection.Column
            ? MeasureColumnFirst(measureSize, in p)
            : MeasureRowFirst(measureSize, in p);
    }

    protected override Size ArrangeOverride(Size finalSize)
    {
        if (FindCollapsedAncestor() != null)
            return finalSize;

        LayoutParams p = new(this);

        return FillDirection == FlexFillDirection.Column
            ? ArrangeColumnFirst(finalSize, in p)
            : ArrangeRowFirst(finalSize, in p);
    }

    // === ROW-FIRST MEASURE/ARRANGE ===

    private Size MeasureRowFirst(Size availableSize, in LayoutParams p)
    {

        // An infinite width, as inside a horizontal ScrollViewer, falls back to the last arranged
        // width; before any arrange that is 0, so the column count falls back to MaxCols.
        double avail = double.IsPositiveInfinity(availableSize.Width) ? _lastArrangeWidth : availableSize.Width;
        _lastMeasureWidth = avail;

        // First measure: probe child natural sizes at infinite column width, clamp to zone-brokered column
        // bounds, and stabilize the resolved column count so child-induced toggles (e.g. validation messages)
        // don't change layout. Subsequent measures replay the cached resolved count.
        int cols = ResolveColumnsForLayout(avail, availableSize.Height, probe: true, in p);
        double colW = CalculateColumnWidth(avail, cols, in p);

        // First pass: measure (reset cached heights)
        var rowHeights = _rowHeightsBuffer;
        rowHeights.Reset();

        int col = 0;
        int row = 0;
        double colSpacing = p.ColumnSpacing;

        UIElementCollection children = InternalChildren;
        int childrenCount = children.Count;
        for (int i = 0; i < childrenCount; i++)
        {
            UIElement child = children[i];
            if (child.Visibility == Visibility.Collapsed)
                continue;

            int span = GetEffectiveSpan(child, cols);
            // A span that does not fit in the rest of the current row wraps to a new row, leaving
            // the trailing cells of the old row empty.
            if (col + span > cols)
            {
                row++;
                col = 0;
            }

            // A spanning child also covers the gaps it crosses, e.g. colW 100, spacing 10, span 3
            // gives 3*100 + 2*10 = 320.
            double childWidth = colW * span + colSpacing * (span - 1);
            child.Measure(new Size(childWidth, availableSize.Height));
            rowHeights.Track(row, child.DesiredSize.Height);

            col += span;
            if (col >= cols)
            {
                row++;
                col = 0;
            }
        }

        double totalHeight = rowHeights.GetTotalHeight(p.RowSpacing);
        _lastMeasuredHeight = totalHeight;
        _rowFirstHeightsValid = true;

        // Reports zero width so the panel takes whatever width the parent offers; only the height
        // is demanded.
        return new Size(0, totalHeight);
    }

    private Size ArrangeRowFirst(Size finalSize, in LayoutParams p)
    {
        // Cache the arrange width so measure can fall back to it
        _lastArrangeWidth = finalSize.Width;

        // Arrange must use the same resolved columns as the most recent measure to honor the panel contract.
        int cols = ResolveColumnsForLayout(finalSize.Width, finalSize.Height, probe: false, in p);
        double colW = CalculateColumnWidth(finalSize.Width, cols, in p);
        double colSpacing = p.ColumnSpacing;
        double rowSpacing = p.RowSpacing;

        // Check if re-measure is needed (arrange width differs from measure width,
        // or children exceed allocated space)
        bool widthChanged = Math.Abs(finalSize.Width - _lastMeasureWidth) > 0.5;
        // This also flags a child whose desired width is wider than the whole panel, which can
        // happen after the width probe measured it at infinite width.
        bool childrenOverflow = NeedsRemeasure(finalSize.Width);
        bool needsRemeasure = false;
        if (widthChanged || childrenOverflow)
        {
            _consecutiveWidthMismatchedArranges++;
            // Re-measuring is capped at three consecutive mismatches; beyond that, arrange uses
            // the existing desired sizes as they are.
            if (_consecutiveWidthMismatchedArranges <= MaxConsecutiveWidthMismatchedArranges)
            {
                RemeasureChildrenRowFirst(cols, colW, finalSize.Height, in p);
                needsRemeasure = true;
                _rowFirstHeightsValid = false;
            }
        }
        else
        {
            _consecutiveWidthMismatchedArranges = 0;
        }

        UIElementCollection children = InternalChildren;
        int childCount = children.Count;

        // Use cached row heights if available and no remeasure happened — skip the tracking pass
        var rowHeights = _rowHeightsBuffer;
        // Row heights must be rebuilt from DesiredSize after any re-measure, because the heights
        // cached by measure were taken at the old width.
        if (!_rowFirstHeightsValid || needsRemeasure)
        {
            rowHeights.Reset();
            int tTrack = 0;
            int tRowTrack = 0;
            for (int i = 0; i < childCount; i++)
            {
                UIElement child = children[i];
                if (child.Visibility == Visibility.Collapsed)
                    continue;

                int span = GetEffectiveSpan(child, cols);
                if (tTrack + span > cols)
                {
                    tRowTrack++;
                    tTrack = 0;
                }

                rowHeights.Track(tRowTrack, child.DesiredSize.Height);
                tTrack += span;
                if (tTrack >= cols)
                {
                    tRowTrack++;
                    tTrack = 0;
                }
            }
            _rowFirstHeightsValid = true;
        }

        // Arrange
        int col = 0;
        int row = 0;
        double yOffset = 0;

        for (int i = 0; i < childCount; i++)
        {
            UIElement child = children[i];

            if (child.Visibility == Visibility.Collapsed)
            {
                // Collapsed children are still arranged at an empty rect so they drop their
                // previous layout slot.
                child.Arrange(default);
                continue;
            }

            int span = GetEffectiveSpan(child, cols);

            if (col + span > cols)
            {
                // This wrap logic must match MeasureRowFirst and the tracking pass exactly, or
                // rowHeights[row] would index the wrong row.
                yOffset += rowHeights[row] + rowSpacing;
                row++;
                col = 0;
            }

            double x = col * (colW + colSpacing);
            double childWidth = colW * span + colSpacing * (span - 1);
            double childHeight = rowHeights[row];

            child.Arrange(new Rect(x, yOffset, childWidth, childHeight));

            col += span;
            if (col >= cols)
            {
                yOffset += rowHeights[row] + rowSpacing;
                row++;
                col = 0;
            }
        }

        double totalHeight = rowHeights.GetTotalHeight(rowSpacing);

        // If arranged height differs significantly from measured height,
        // schedule a new measure pass to correct the layout. Bounded by
        // _invalidateMeasureRetries to prevent infinite invalidation loops
        // that starve input processing.
        if (Math.Abs(totalHeight - _lastMeasuredHeight) > 0.5)
        {
            // At most two invalidations in a row; the counter resets once arranged and measured
            // heights agree within 0.5.
            if (_invalidateMeasureRetries < MaxConsecutiveInvalidations)
            {
                _invalidateMeasureRetries++;
                InvalidateMeasure();
            }
        }
        else
        {
            _invalidateMeasureRetries = 0;
        }

        return new Size(finalSize.Width, totalHeight);
    }

    // === COLUMN-FIRST MEASURE/ARRANGE ===

    /// <summary>
    /// Column-first layout with proper content distribution.
    /// First measures all children at full column width to get heights,
    /// then distributes them across columns to balance total heights.
    /// Uses binary search on max column height with sequential assignment.
    /// </summary>
    private Size MeasureColumnFirst(Size availableSize, in LayoutParams p)
    {
        double avail = double.IsPositiveInfinity(availableSize.Width) ? _lastArrangeWidth : availableSize.Width;
        _lastMeasureWidth = avail;

        int columns = ResolveColumnsForLayout(avail, availableSize.Height, probe: true, in p);
        double colW = CalculateColumnWidth(avail, columns, in p);

        // First pass: measure children at full column width
        double colSpacing = p.ColumnSpacing;
        List<UIElement> visibleChildren = CollectVisibleChildren();
        int visibleCount = visibleChildren.Count;

        // Buffers only grow and are reused across passes; entries at index count and above are
        // stale and never read.
        EnsureColumnFirstBuffers(visibleCount);
        double[] heights = _columnFirstHeights;

        for (int i = 0; i < visibleCount; i++)
        {
            UIElement child = visibleChildren[i];
            int span = GetEffectiveSpan(child, columns);
            double childWidth = colW * span + colSpacing * (span - 1);
            child.Measure(new Size(childWidth, availableSize.Height));
            heights[i] = child.DesiredSize.Height;
        }

        // Second pass: distribute to columns using binary search + sequential assignment
        DistributeToColumns(heights, _columnFirstAssignments, visibleCount, columns, p.RowSpacing);

        // Find tallest column height
        double maxColHeight = GetTallestColumnHeight(heights, _columnFirstAssignments, visibleCount, columns, p.RowSpacing);

        _lastMeasuredHeight = maxColHeight;
        _columnFirstCachedColumns = columns;
        _columnFirstCachedCount = visibleCount;
        _columnFirstResultsValid = true;

        return new Size(0, maxColHeight);
    }

    private void EnsureColumnFirstBuffers(int n)
    {
        if (_columnFirstHeights.Length < n)
            _columnFirstHeights = new double[n];
        if (_columnFirstAssignments.Length < n)
            _columnFirstAssignments = new int[n];
    }

    /// <summary>
    /// Distributes items across columns to minimize the maximum column height.
    /// Uses binary search on max column height, then sequential assignment.
    /// </summary>
    private static void DistributeToColumns(double[] heights, int[] assignments, int count, int columns, double rowSpacing)
    {
        // With one column or no items, every item goes to column 0.
        if (columns <= 1 || count == 0)
        {
            Array.Clear(assignments, 0, count);
            return;
        }

        // If items fit 1:1 or fewer, one item per column
        if (count <= columns)
        {
            for (int i = 0; i < count; i++)
                assignments[i] = Math.Min(i, columns - 1);
            return;
        }

        // Binary search for minimum max-column-height
        // Lower bound: tallest single item or the even share, whichever is larger
        // Upper bound: total height (all in one column)
        double maxHeight = 0;
        double total = 0;
        for (int i = 0; i < count; i++)
        {
            double h = heights[i];
            if (h > maxHeight) maxHeight = h;
            total += h;
        }
        total += rowSpacing * (count - 1);

        // The optimum lies in [max(tallest item, even share), total], e.g. heights 40,60,20 with
        // spacing 0 in 2 columns gives lo 60 and hi 120.
        double lo = Math.Max(maxHeight, total / columns);
        double hi = total;

        // Thirty halvings shrink the range by about 2^30, far below a pixel; hi always stays a
        // feasible height.
        for (int iter = 0; iter < 30; iter++)
        {
            double mid = (lo + hi) * 0.5;
            if (CanFitInColumns(heights, count, columns, mid, rowSpacing))
                hi = mid;
            else
                lo = mid;
        }

        AssignToColumns(heights, count, columns, hi, assignments, rowSpacing);
    }

    /// <summary>
    /// Checks if items can be distributed into the given number of columns
    /// such that no column exceeds maxColumnHeight.
    /// </summary>
    private static bool CanFitInColumns(double[] heights, int count, int columns, double maxColumnHeight, double rowSpacing)
    {
        int usedColumns = 1;
        double currentHeight = 0;
        int itemInColumn = 0;

        for (int i = 0; i < count; i++)
        {
            double spacing = itemInColumn > 0 ? rowSpacing : 0;
            // The 0.001 tolerance keeps floating-point drift from rejecting an exact fit; an item
            // taller than the limit still gets a column of its own.
            if (itemInColumn > 0 && currentHeight + spacing + heights[i] > maxColumnHeight + 0.001)
            {
                usedColumns++;
                if (usedColumns > columns)
                    return false;

                currentHeight = heights[i];
                itemInColumn = 1;
            }
            else
            {
                currentHeight += spacing + heights[i];
                itemInColumn++;
            }
        }

        return true;
    }

    /// <summary>
    /// Assigns items to columns sequentially, ensuring no column exceeds maxColumnHeight,
    /// and that all columns have at least one item when possible.
    /// </summary>
    private static void AssignToColumns(double[] heights, int count, int columns, double maxColumnHeight, int[] assignments, double rowSpacing)
    {
        int currentColumn = 0;
        double currentHeight = 0;
        int itemInColumn = 0;

        for (int i = 0; i < count; i++)
        {
            int remainingItems = count - i;
            int remainingColumns = columns - currentColumn;
            double spacing = itemInColumn > 0 ? rowSpacing : 0;

            // If fewer items remain than columns left and we already have items,
            // force start a new column so later columns aren't starved (left empty).
            if (remainingItems < remainingColumns && currentColumn < columns - 1 && itemInColumn > 0)
            {
                currentColumn++;
                currentHeight = heights[i];
                itemInColumn = 1;
            }
            else if (currentColumn < columns - 1 &&
                itemInColumn > 0 && currentHeight + spacing + heights[i] > maxColumnHeight + 0.001)
            {
                currentColumn++;
                currentHeight = heights[i];
                itemInColumn = 1;
            }
            else
            {
                currentHeight += spacing + heights[i];
                itemInColumn++;
            }

            assignments[i] = currentColumn;
        }
    }

    /// <summary>Returns the height of the tallest column.</summary>
    private static double GetTallestColumnHeight(double[] heights, int[] assignments, int count, int columns, double rowSpacing)
    {
        Span<double> colHeights = stackalloc double[StackAllocColumnCap];
        Span<int> colCounts = stackalloc int[StackAllocColumnCap];
        // Up to 32 columns use stack memory; more columns fall back to heap arrays. Both are
        // sliced to exactly `columns` entries.
        if (columns > StackAllocColumnCap)
        {
            colHeights = new double[columns];
            colCounts = new int[columns];
        }

        colHeights = colHeights[..columns];
        colCounts = colCounts[..columns];

        for (int i = 0; i < count; i++)
        {
            int ci = assignments[i];
            colHeights[ci] += heights[i];
            colCounts[ci]++;
        }

        double maxColHeight = 0;
        for (int i = 0; i < columns; i++)
        {
            // Spacing is added only between items in a column, so a single-item column gets none.
            if (colCounts[i] > 1) colHeights[i] += rowSpacing * (colCounts[i] - 1);
            if (colHeights[i] > maxColHeight) maxColHeight = colHeights[i];
        }

        return maxColHeight;
    }

    // === HELPERS ===

    private List<UIElement> CollectVisibleChildren()
    {
        var buffer = _visibleChildrenBuffer;
        buffer.Clear();
        UIElementCollection children = InternalChildren;
        int count = children.Count;
        if (buffer.Capacity < count)
            buffer.Capacity = count;
        for (int i = 0; i < count; i++)
        {
            UIElement child = children[i];
            if (child.Visibility != Visibility.Collapsed)
                buffer.Add(child);
        }

        return buffer;
    }

    private bool NeedsRemeasure(double finalWidth)
    {
        UIElementCollection children = InternalChildren;
        int n = children.Count;
        for (int i = 0; i < n; i++)
        {
            UIElement child = children[i];
            if (child.Visibility != Visibility.Collapsed && child.DesiredSize.Width > finalWidth)
                return true;
        }

        return false;
    }

    private void RemeasureChildrenRowFirst(int columns, double columnWidth, double availableHeight, in LayoutParams p)
    {
        int col = 0;
        double colSpacing = p.ColumnSpacing;
        UIElementCollection children = InternalChildren;
        int n = children.Count;
        for (int i = 0; i < n; i++)
        {
            UIElement child = children[i];
            if (child.Visibility == Visibility.Collapsed)
                continue;

            int span = GetEffectiveSpan(child, columns);
            if (col + span > columns)
                col = 0;

            double childWidth = columnWidth * span + colSpacing * (span - 1);
            child.Measure(new Size(childWidth, availableHeight));

            col += span;
            if (col >= columns)
                col = 0;
        }
    }

    /// <summary>
    /// Resolve the actual number of columns for the current call (measure or arrange),
    /// to honor the panel's measure/arrange contract — Arrange MUST use the same column
    /// count as the most recent measure pass, otherwise children sized to the measured
    /// column width end up narrower than their arrange slot and become left-loaded.
    ///
    /// On a probe (measure), we determine the natural per-item width at infinite column
    /// width, cache it, and use it to compute the column count from the clamped slot
    /// width — so widening column bounds can grow the column count. Arrange reuses the
    /// cached natural width and re-derives the column count from the current bounds.
    /// </summary>
    private int ResolveColumnsForLayout(double availableWidth, double availableHeight, bool probe, in LayoutParams p)
    {
        // Arrange reuses the width cached by measure so both passes derive the same column count;
        // if arrange runs with no cache yet, it probes once.
        if (probe || _naturalPerColumn < 0)
            _naturalPerColumn = ProbeNaturalPerColumn(availableHeight, in p);

        int maxCols = p.MaxCols;
        if (availableWidth <= 0 || double.IsPositiveInfinity(availableWidth))
            return maxCols;

        double slotWidth = EffectiveSlotWidth(_naturalPerColumn, in p);
        if (slotWidth <= 0)
            return maxCols;

        double totalNeeded = slotWidth + p.ColumnSpacing;
        // Adding one spacing to the width accounts for n columns having only n-1 gaps, e.g. avail
        // 330, slot 100, spacing 10 gives (330+10)/110 = 3.
        int fit = Math.Clamp((int)((availableWidth + p.ColumnSpacing) / totalNeeded), 1, maxCols);

        return fit;
    }

    /// <summary>
    /// Natural per-column slot width = natural item width clamped by zone-brokered column bounds.
    /// The unclamped natural width is used as the floor cache so widening MaxColumnWidth can
    /// re-derive a smaller column count instead of being defeated by an early-collapsed cache.
    /// </summary>
    private static double EffectiveSlotWidth(double naturalPerColumn, in LayoutParams p)
    {
        double width = naturalPerColumn;
        if (p.MinColumnWidth > 0 && width < p.MinColumnWidth)
            width = p.MinColumnWidth;
        if (p.MaxColumnWidth > 0 && width > p.MaxColumnWidth)
            width = p.MaxColumnWidth;

        return width;
    }

    /// <summary>
    /// Probes children at infinite column width to determine the natural per-item width.
    /// Returns the widest per-item width across children.
    /// </summary>
    private double ProbeNaturalPerColumn(double availableHeight, in LayoutParams p)
    {
        int maxCols = p.MaxCols;
        double colSpacing = p.ColumnSpacing;
        double natural = 0;

        UIElementCollection children = InternalChildren;
        int n = children.Count;
        for (int i = 0; i < n; i++)
        {
            UIElement child = children[i];
            if (child.Visibility == Visibility.Collapsed)
                continue;

            int span = GetEffectiveSpan(child, maxCols);
            // This probe measures each visible child at infinite width, so every measure pass
            // measures each child twice, the second time at its real width.
            child.Measure(new Size(double.PositiveInfinity, availableHeight));
            // A spanning child's width is split back into one column's share, e.g. desired 320,
            // spacing 10, span 3 gives (320-20)/3 = 100.
            double width = (child.DesiredSize.Width - colSpacing * (span - 1)) / span;
            if (width > natural)
                natural = width;
        }

        return natural;
    }

    /// <summary>Calculates the width each column gets — fills the allocated space evenly.</summary>
    private double CalculateColumnWidth(double availableWidth, int columns, in LayoutParams p)
    {
        if (double.IsPositiveInfinity(availableWidth) || columns <= 0)
            return availableWidth;

        double totalSpacing = p.ColumnSpacing * (columns - 1);
        double colW = Math.Max(0, (availableWidth - totalSpacing) / columns);

        // Left alignment never widens a column past its clamped natural width, but it can narrow
        // it to fit.
        if (p.ColumnAlignment == FlexColumnAlignment.Left && _naturalPerColumn > 0)
        {
            // Left alignment: columns shrink to natural item width (clamped to the zone-brokered
            // column range), not expand to fill the panel.
            double naturalClamped = EffectiveSlotWidth(_naturalPerColumn, in p);

            return Math.Min(colW, naturalClamped);
        }

        // Stretch or unmeasured: fill available width, capped by MaxColumnWidth when set.
        if (p.MaxColumnWidth > 0 && colW > p.MaxColumnWidth)
            return p.MaxColumnWidth;

        return colW;
    }

    /// <summary>
    /// Spans are clamped to [1, columns], so a zero, negative or oversized span still takes at
    /// least one cell and never more than a row.
    /// </summary>
    private static int GetEffectiveSpan(UIElement child, int columns) =>
        Math.Clamp(GetColumnSpan(child), 1, columns);

    // === DYNAMICALLY TRACKED HEIGHTS ===
    // Supports any number of rows; the backing array grows as needed.
    // Used during arrange to recalculate actual row heights with final column width.
    private sealed class RowHeightTracker
    {
        private double[] _heights = new double[8];
        private int _count;

        /// <summary>
        /// Rows that were never tracked read as height 0, not as an out-of-range error.
        /// </summary>
        public double this[int row] => row < _count ? _heights[row] : 0;

        public void Reset()
        {
            if (_count > 0)
            {
                Array.Clear(_heights, 0, _count);
                _count = 0;
            }
        }

        public void Track(int row, double height)
        {
            EnsureCapacity(row + 1);

            if (row >= _count)
                _count = row + 1;

            if (height > _heights[row])
                _heights[row] = height;
        }

        public double GetTotalHeight(double rowSpacing)
        {
            if (_count == 0)
                return 0;

            double total = 0;
            for (int i = 0; i < _count; i++)
                total += _heights[i];

            total += rowSpacing * (_count - 1);
            return total;
        }

        private void EnsureCapacity(int required)
        {
            if (required <= _heights.Length)
                return;

            int newSize = _heights.Length;
            // Capacity doubles from 8, so growth is amortised; the starting length is never 0, so
            // the loop always ends.
            while (newSize < required)
                newSize *= 2;

            var newArray = new double[newSize];
            Array.Copy(_heights, newArray, _heights.Length);
            _heights = newArray;
        }
    }
}
