/*
 * Backs a drop-down picker whose list is filtered as the user types. ItemsSource is wrapped in a
 * CollectionViewSource, and its view, with FilterPredicate attached, is published as
 * FilteredItems. Changing SearchText or DisplayMemberPath refreshes that view, and the predicate
 * matches the search text against each item's display string. Display strings come from
 * ResolveDisplayText, which reads the DisplayMemberPath property through reflection with a
 * per-type cache. Selecting a non-null item closes the drop-down, and closing clears SearchText so
 * the next open shows the full list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace RENVETRO.Core.UserControls
{
    public partial class SearchableComboBox : UserControl
    {
        public static readonly DependencyProperty ItemsSourceProperty =
            DependencyProperty.Register(nameof(ItemsSource), typeof(IEnumerable), typeof(SearchableComboBox),
                new FrameworkPropertyMetadata(null, OnItemsSourceChanged));

        public static readonly DependencyProperty SelectedItemProperty =
            DependencyProperty.Register(nameof(SelectedItem), typeof(object), typeof(SearchableComboBox),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnSelectedItemChanged));

        public static readonly DependencyProperty DisplayMemberPathProperty =
            DependencyProperty.Register(nameof(DisplayMemberPath), typeof(string), typeof(SearchableComboBox),
                new PropertyMetadata(string.Empty, OnDisplayMemberPathChanged));

        public static readonly DependencyProperty PlaceholderProperty =
            DependencyProperty.Register(nameof(Placeholder), typeof(string), typeof(SearchableComboBox),
                new PropertyMetadata("Select…"));

        public static readonly DependencyProperty SearchPlaceholderProperty =
            DependencyProperty.Register(nameof(SearchPlaceholder), typeof(string), typeof(SearchableComboBox),
                new PropertyMetadata("Search"));

        public static readonly DependencyProperty IsDropDownOpenProperty =
            DependencyProperty.Register(nameof(IsDropDownOpen), typeof(bool), typeof(SearchableComboBox),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnIsDropDownOpenChanged));

        public static readonly DependencyProperty SearchTextProperty =
            DependencyProperty.Register(nameof(SearchText), typeof(string), typeof(SearchableComboBox),
                new FrameworkPropertyMetadata(string.Empty, OnSearchTextChanged));

        public static readonly DependencyProperty FilteredItemsProperty =
            DependencyProperty.Register(nameof(FilteredItems), typeof(IEnumerable), typeof(SearchableComboBox),
                new PropertyMetadata(null));

        public static readonly DependencyProperty SelectedItemTemplateProperty =
            DependencyProperty.Register(nameof(SelectedItemTemplate), typeof(DataTemplate), typeof(SearchableComboBox),
                new PropertyMetadata(null));

        private static readonly DependencyPropertyKey SelectedItemDisplayTextPropertyKey =
            DependencyProperty.RegisterReadOnly(nameof(SelectedItemDisplayText), typeof(string), typeof(SearchableComboBox),
                new PropertyMetadata(null));

        public static readonly DependencyProperty SelectedItemDisplayTextProperty = SelectedItemDisplayTextPropertyKey.DependencyProperty;

        /// <summary>
        /// Keyed by runtime item type and DisplayMemberPath. A null PropertyInfo is stored as well,
        /// so a missing property is not looked up again, and the cache is cleared whenever
        /// ItemsSource or DisplayMemberPath changes.
        /// </summary>
        private readonly Dictionary<(Type, string), PropertyInfo> _propertyCache = new();

        /// <summary>
        /// Owns the view exposed as FilteredItems. One instance lives for the control's lifetime
        /// and is re-pointed at each new ItemsSource.
        /// </summary>
        private readonly CollectionViewSource _viewSource = new();

        public SearchableComboBox()
        {
            InitializeComponent();
            Loaded += OnLoaded;
            Unloaded += OnUnloaded;
        }

        public IEnumerable ItemsSource
        {
            get => (IEnumerable)GetValue(ItemsSourceProperty);
            set => SetValue(ItemsSourceProperty, value);
        }

        public object SelectedItem
        {
            get => GetValue(SelectedItemProperty);
            set => SetValue(SelectedItemProperty, value);
        }

        public string DisplayMemberPath
        {
            get => (string)GetValue(DisplayMemberPathProperty);
            set => SetValue(DisplayMemberPathProperty, value);
        }

        public string Placeholder
        {
            get => (string)GetValue(PlaceholderProperty);
            set => SetValue(PlaceholderProperty, value);
        }

        public string SearchPlaceholder
        {
            get => (string)GetValue(SearchPlaceholderProperty);
            set => SetValue(SearchPlaceholderProperty, value);
        }

        public bool IsDropDownOpen
        {
            get => (bool)GetValue(IsDropDownOpenProperty);
            set => SetValue(IsDropDownOpenProperty, value);
        }

        public string SearchText
        {
            get => (string)GetValue(SearchTextProperty);
            set => SetValue(SearchTextProperty, value);
        }

        public IEnumerable FilteredItems
        {
            get => (IEnumerable)GetValue(FilteredItemsProperty);
            private set => SetValue(FilteredItemsProperty, value);
        }

        public DataTemplate SelectedItemTemplate
        {
            get => (DataTemplate)GetValue(SelectedItemTemplateProperty);
            set => SetValue(SelectedItemTemplateProperty, value);
        }

        public string SelectedItemDisplayText
        {
            get => (string)GetValue(SelectedItemDisplayTextProperty);
            private set => SetValue(SelectedItemDisplayTextPropertyKey, value);
        }

        /// <summary>
        /// Runs on every ItemsSource assignment, including before the control is loaded. It empties
        /// the property cache, then rebuilds the filtered view over the new collection.
        /// </summary>
        private static void OnItemsSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is SearchableComboBox combo)
            {
                combo._propertyCache.Clear();
                combo.RebuildView();
            }
        }

        private static void OnSelectedItemChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not SearchableComboBox combo)
                return;

            // Display text is recomputed on every change, including a change to null, which gives
            // null display text.
            combo.RecomputeDisplayText();

            // Auto-close on selection, but only when the new value isn't null.
            if (e.NewValue is not null && combo.IsDropDownOpen)
                combo.IsDropDownOpen = false;
        }

        private static void OnDisplayMemberPathChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is SearchableComboBox combo)
            {
                // The cache is emptied first, so both the selected item's text and the filter
                // resolve through the new path.
                combo._propertyCache.Clear();
                combo.RecomputeDisplayText();
                combo.ApplyFilter();
            }
        }

        private static void OnSearchTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is SearchableComboBox combo)
                combo.ApplyFilter();
        }

        /// <summary>
        /// Opening is not handled here, so only the transition to false has an effect. Setting
        /// SearchText on close runs OnSearchTextChanged, which refreshes the view at once.
        /// </summary>
        private static void OnIsDropDownOpenChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is not SearchableComboBox combo)
                return;

            // Reset filter on close so the next open shows the full list. Host code can still
            // pre-set SearchText before opening to launch in filtered state.
            if (e.NewValue is bool opening && opening == false)
                combo.SearchText = string.Empty;
        }

        private void RebuildView()
        {
            // With no source, the view is detached and FilteredItems is cleared. SetCurrentValue
            // keeps any binding on FilteredItems in place.
            if (ItemsSource is null)
            {
                _viewSource.Source = null;
                SetCurrentValue(FilteredItemsProperty, null);
                return;
            }

            _viewSource.Source = ItemsSource;
            // Reading View after assigning Source yields the view over the new collection. The
            // filter is attached before the view is published, so the first display already honors
            // any SearchText set beforehand.
            var view = _viewSource.View;
            view.Filter = FilterPredicate;
            SetCurrentValue(FilteredItemsProperty, view);
        }

        private void ApplyFilter()
        {
            // Before a source or its view exists there is nothing to refresh; RebuildView applies
            // the filter once a source arrives.
            if (ItemsSource is null)
                return;

            var view = _viewSource.View;
            if (view is null)
                return;

            // OnUnloaded may have detached the filter, so it is reattached here before Refresh;
            // otherwise the refresh would show every item.
            if (view.Filter is null)
                view.Filter = FilterPredicate;

            // Refresh re-runs FilterPredicate over every item in the source.
            view.Refresh();
        }

        private void OnLoaded(object sender, RoutedEventArgs e)
        {
            RebuildView();
        }

        private void OnUnloaded(object sender, RoutedEventArgs e)
        {
            // Detaching the filter drops the view's reference to this control's predicate.
            // OnLoaded and ApplyFilter attach it again.
            if (_viewSource.View is not null)
                _viewSource.View.Filter = null;
        }

        /// <summary>
        /// With an empty search every item passes, including null items. Otherwise a match is a
        /// case-insensitive substring test, so "an" keeps "Banana" because IndexOf returns 1, and
        /// an item with empty display text is dropped.
        /// </summary>
        private bool FilterPredicate(object item)
        {
            if (string.IsNullOrEmpty(SearchText))
                return true;

            if (item is null)
                return false;

            var displayed = ExtractDisplayValue(item);

            if (string.IsNullOrEmpty(displayed))
                return false;

            return displayed.IndexOf(SearchText, StringComparison.OrdinalIgnoreCase) >= 0;
        }

        private void RecomputeDisplayText()
        {
            var selected = SelectedItem;
            // A null selection gives null display text without calling ExtractDisplayValue.
            SelectedItemDisplayText = selected is null ? null : ExtractDisplayValue(selected);
        }

        private string ExtractDisplayValue(object item)
        {
            return ResolveDisplayText(item, DisplayMemberPath, _propertyCache);
        }

        /// <summary>
        /// Static, so it can run without a control instance. Passing a cache reuses property
        /// lookups across calls, and without one the same lookup runs uncached on each call.
        /// </summary>
        internal static string ResolveDisplayText(object item, string displayMemberPath,
            IDictionary<(Type, string), PropertyInfo> cache = null)
        {
            if (item is null)
                return null;

            // Without a path, the item's own ToString is the display text.
            if (string.IsNullOrEmpty(displayMemberPath))
                return item.ToString();

            var key = (item.GetType(), displayMemberPath);
            PropertyInfo prop;

            if (cache is not null)
            {
                if (!cache.TryGetValue(key, out prop))
                {
                    // The lookup uses the runtime type and public instance properties only,
                    // ignoring case, so a path "label" finds a property named Label. A dotted path
                    // is looked up as one property name.
                    prop = item.GetType().GetProperty(
                        displayMemberPath,
                        BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                    cache[key] = prop;
                }
            }
            else
            {
                prop = item.GetType().GetProperty(
                    displayMemberPath,
                    BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
            }

            // Example: an item whose Label property holds "Red" gives "Red". If the property is
            // missing or its value is null, the item's ToString is returned instead.
            return prop?.GetValue(item)?.ToString() ?? item.ToString();
        }
    }
}
