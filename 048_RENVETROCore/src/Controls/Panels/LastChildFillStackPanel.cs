/*
 * Lays out the visible children left to right in one row and lets the last visible child take the
 * width left over. Measure walks the children in order and offers each one only the width that the
 * children before it have not used. Arrange places every child except the last at its desired
 * width and gives the last visible child the rest of the final width. Both passes find that child
 * with FindLastVisibleChildIndex and skip collapsed children. Spacing is added only between
 * visible children, and every child gets the full height.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace RENVETRO.Core.Controls.Panels;

/// <summary>
/// Stack panel that gives the last visible child all remaining available width.
/// </summary>
public class LastChildFillStackPanel : Panel
{
    public static readonly DependencyProperty SpacingProperty =
        DependencyProperty.Register(nameof(Spacing), typeof(double), typeof(LastChildFillStackPanel),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.AffectsMeasure));

    public double Spacing
    {
        get => (double)GetValue(SpacingProperty);
        set => SetValue(SpacingProperty, value);
    }

    protected override Size MeasureOverride(Size availableSize)
    {
        UIElementCollection children = InternalChildren;
        double spacing = Spacing;
        // When the width is infinite, every child is measured at infinite width, including the
        // last, so the fill rule only takes effect under a finite width.
        bool widthConstrained = !double.IsPositiveInfinity(availableSize.Width);

        int lastVisibleChildIndex = FindLastVisibleChildIndex();

        double idealWidth = 0;
        double maxHeight = 0;
        int visibleCount = 0;

        for (int index = 0; index < children.Count; index++)
        {
            UIElement child = children[index];
            if (child.Visibility == Visibility.Collapsed)
                continue;

            // Spacing is added only before the second and later visible children; three visible
            // children with spacing 4 add 8 in total.
            double itemSpacing = visibleCount > 0 ? spacing : 0;

            if (index == lastVisibleChildIndex && widthConstrained)
            {
                // Last child gets all remaining width
                double remainingWidth = Math.Max(0, availableSize.Width - idealWidth - itemSpacing);
                child.Measure(new Size(remainingWidth, availableSize.Height));
            }
            else
            {
                // Children before the last also get only the width that is left, so a wide early
                // child can leave later children measured at zero width.
                double measureWidth = widthConstrained
                    ? Math.Max(0, availableSize.Width - idealWidth - itemSpacing)
                    : double.PositiveInfinity;
                child.Measure(new Size(measureWidth, availableSize.Height));
            }

            idealWidth += itemSpacing + child.DesiredSize.Width;
            if (child.DesiredSize.Height > maxHeight)
                maxHeight = child.DesiredSize.Height;

            visibleCount++;
        }

        // When the height is bounded, the panel asks for all of it; it falls back to its tallest
        // child only when the height is infinite.
        double totalHeight = double.IsPositiveInfinity(availableSize.Height) ? maxHeight : availableSize.Height;
        return new Size(idealWidth, totalHeight);
    }

    protected override Size ArrangeOverride(Size finalSize)
    {
        UIElementCollection children = InternalChildren;
        double spacing = Spacing;

        int lastVisibleChildIndex = FindLastVisibleChildIndex();

        double idealWidthBeforeLast = 0;
        int visibleBeforeLast = 0;

        for (int index = 0; index < children.Count; index++)
        {
            UIElement child = children[index];
            if (child.Visibility == Visibility.Collapsed)
                continue;

            if (index == lastVisibleChildIndex)
                break;

            // This rebuilds the same running width that measure used, from the children's desired
            // widths and the spacing between them.
            idealWidthBeforeLast += (visibleBeforeLast > 0 ? spacing : 0) + child.DesiredSize.Width;
            visibleBeforeLast++;
        }

        // Give last child remaining width
        double lastChildFillWidth = 0;
        if (lastVisibleChildIndex >= 0)
        {
            UIElement lastChild = children[lastVisibleChildIndex];
            double lastChildSpacing = visibleBeforeLast > 0 ? spacing : 0;
            double availableForLast = finalSize.Width - idealWidthBeforeLast - lastChildSpacing;
            // Children of 50 and 30 with spacing 4 take 84, so a 200 final width gives the last
            // child 200 - 84 - 4 = 112. The Max keeps the last child at least at its desired
            // width, even when that pushes the row past finalSize.
            lastChildFillWidth = Math.Max(availableForLast, lastChild.DesiredSize.Width);
        }

        double xOffset = 0;
        int visibleCount = 0;

        for (int index = 0; index < children.Count; index++)
        {
            UIElement child = children[index];
            if (child.Visibility == Visibility.Collapsed)
            {
                // Collapsed children are arranged into an empty rect, so they take no space in the
                // row.
                child.Arrange(default);
                continue;
            }

            double itemSpacing = visibleCount > 0 ? spacing : 0;
            xOffset += itemSpacing;

            double childWidth = index == lastVisibleChildIndex
                ? lastChildFillWidth
                : child.DesiredSize.Width;

            child.Arrange(new Rect(xOffset, 0, childWidth, finalSize.Height));
            xOffset += childWidth;
            visibleCount++;
        }

        return finalSize;
    }

    /// <summary>
    /// Returns -1 when every child is collapsed; no index then matches, so no child is treated as
    /// the last one.
    /// </summary>
    private int FindLastVisibleChildIndex()
    {
        for (int index = InternalChildren.Count - 1; index >= 0; index--)
        {
            if (InternalChildren[index].Visibility != Visibility.Collapsed)
                return index;
        }

        return -1;
    }
}
