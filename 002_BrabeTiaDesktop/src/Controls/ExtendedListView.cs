/*
 * A ListView that, once loaded, sets up its inner ScrollViewer and, when UseStickyHeaders is on,
 * uses a Label found under its parent as a frozen group header. OnLoaded finds these parts,
 * applies the scroll settings and the scrollbar style, measures where the first group sits and
 * makes room above the list. After that, ScrollChanged calls UpdateFrozenGroupHeader on each
 * scroll. That method hit-tests just below the measured offset, walks up to the GroupItem found
 * there and copies its group Name into the label. The measured offsets are shared fields, so
 * GetListViewMargins must run before any hit-test.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using BrabeTia.Desktop.Behaviors;
using NLog;

namespace BrabeTia.Desktop.Controls
{
    public class ExtendedListView : ListView
    {
        #region Private Fields
                
        /// <summary>
        /// Y of the first GroupItem relative to the list, minus 2; hit-tests probe 5 units below
        /// it.
        /// </summary>
        private double _listviewHeaderHeight;
        /// <summary>
        /// X of the first GroupItem, copied into the header's left and right margins so it lines up
        /// with the groups.
        /// </summary>
        private double _listviewSideMargin;
        /// <summary>
        /// Fixed at 20 on load and written into the list's top margin.
        /// </summary>
        private double _stickyHeaderHeight;

        #endregion

        public static readonly DependencyProperty UseStickyHeadersProperty = DependencyProperty.Register("UseStickyHeaders", typeof(bool), typeof(ExtendedListView), new PropertyMetadata(false));

        public static readonly DependencyProperty UseDefaultScrollBarProperty = DependencyProperty.Register("UseDefaultScrollBar", typeof(bool), typeof(ExtendedListView), new PropertyMetadata(false));

        /// <summary>
        /// When false, both scrollbars are disabled and ScrollChanged is never subscribed, so a
        /// sticky header only gets its initial update.
        /// </summary>
        public static readonly DependencyProperty UseScrollBarProperty = DependencyProperty.Register("UseScrollBar", typeof(bool), typeof(ExtendedListView), new PropertyMetadata(true));

        public ScrollBar Scroll { get; private set; }
        public ScrollViewer ScrollViewer { get; private set; }
        public Label StickyHeader { get; private set; }

        public bool UseStickyHeaders
        {
            get => (bool)GetValue(UseStickyHeadersProperty);
            set => SetValue(UseStickyHeadersProperty, value);
        }

        public bool UseDefaultScrollBar
        {
            get => (bool) GetValue(UseDefaultScrollBarProperty);
            set => SetValue(UseDefaultScrollBarProperty, value);
        }
        
        public bool UseScrollBar
        {
            get => (bool) GetValue(UseScrollBarProperty);
            set => SetValue(UseScrollBarProperty, value);
        }
        
        #region Constructors

        public ExtendedListView()
        {
            Loaded += OnLoaded;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Called on Loaded
        /// </summary>
        private void OnLoaded(object sender, RoutedEventArgs e)
        {
            // The search starts at Parent rather than at this list, so the label is looked for
            // across the parent's whole subtree.
            StickyHeader = BehaviorHelper.VisualDownwardSearch<Label>(Parent, false);

            if (UseScrollBar)
            {
                Scroll = BehaviorHelper.VisualDownwardSearch<ScrollBar>(this, false);
                ScrollViewer = BehaviorHelper.VisualDownwardSearch<ScrollViewer>(this, false);

                if (ScrollViewer != null)
                {
                    ScrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                    ScrollViewer.VerticalScrollBarVisibility = ScrollBarVisibility.Visible;
                    ScrollViewer.Margin = new Thickness(0, 0, -2, 0);
                    ScrollViewer.ScrollChanged += ScrollViewer_ScrollChanged;
                }

                // Set scrollbar style depends on property 'UseDefaultScrollBar' value
                if (Application.Current.FindResource(UseDefaultScrollBar ? "ScrollBarDefault" : "ScrollBarWithoutWidth") is Style scrollBarDefault && Scroll != null)
                {
                    Scroll.Style = scrollBarDefault;
                }
            }
            else
            {
                ScrollViewer = BehaviorHelper.VisualDownwardSearch<ScrollViewer>(this, false);
                if (ScrollViewer != null)
                {
                    ScrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                    ScrollViewer.VerticalScrollBarVisibility = ScrollBarVisibility.Disabled;
                    ScrollViewer.Margin = new Thickness(0, 0, -2, 0);
                }
            }

            if (!UseStickyHeaders || StickyHeader == null)
            {
                return;
            }

            // The first item container must already be generated; if it is not, the offsets keep
            // their earlier values.
            GetListViewMargins(this);
            var margin = StickyHeader.Margin;
            margin.Right = _listviewSideMargin;
            margin.Left = _listviewSideMargin;
            StickyHeader.Margin = margin;

            // Only the top margin is replaced: a list margin of (4,10,4,0) becomes (4,20,4,0).
            _stickyHeaderHeight = 20;
            margin = Margin;
            margin.Top = _stickyHeaderHeight;
            Margin = margin;

            // Initialize setting of header
            UpdateFrozenGroupHeader(0);
        }


        private void ScrollViewer_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            if (UseStickyHeaders)
            {
                UpdateFrozenGroupHeader(e.VerticalOffset);
            }
        }

        private void UpdateFrozenGroupHeader(double position)
        {
            if (StickyHeader == null)
            {
                return;
            }
            
            try
            {
                if (HasItems)
                {
                    var firstVisibleGroupItem = GetFirstVisibleGroupItem(this);
                    if (firstVisibleGroupItem != null)
                    {
                        // A GroupItem's content is its group object, and its Name is read by
                        // reflection. If that type has no Name, GetValue throws and the catch
                        // hides the header.
                        var itemsSourceList = firstVisibleGroupItem.Content;
                        var itemsSourceType = itemsSourceList.GetType();
                        var groupNameProperty = itemsSourceType.GetProperty("Name");
                        var groupName = groupNameProperty.GetValue(itemsSourceList);                        
                        StickyHeader.Content = groupName;
                    }
                    else
                    {
                        // With no group under the probe, the label keeps its last name and moves
                        // to top -2.
                        StickyHeader.Margin = new Thickness(_listviewSideMargin, -2, _listviewSideMargin, 0);
                    }

                    StickyHeader.Visibility = Visibility.Visible;
                }
                else
                {
                    StickyHeader.Visibility = Visibility.Hidden;
                }
            }
            catch (Exception ex)
            {
                // Any failure is logged and hides the header instead of escaping the scroll
                // handler.
                LogManager.GetCurrentClassLogger().Error(ex);
                StickyHeader.Visibility = Visibility.Hidden;
            }
        }

        private void GetListViewMargins(ListView listview)
        {
            if (listview.HasItems)
            {
                var item = listview.Items[0];

                if (!(listview.ItemContainerGenerator.ContainerFromItem(item) is ListViewItem firstContainer))
                {
                    return;
                }
                
                // The first container must sit inside a GroupItem, meaning the list is grouped.
                // For example, a group origin at (8,30) gives a header height of 28 and a side
                // margin of 8.
                var translatedPoint = FindUpVisualTree<GroupItem>(firstContainer).TranslatePoint(new Point(0, 0), listview);

                _listviewHeaderHeight = translatedPoint.Y - 2;
                _listviewSideMargin = translatedPoint.X;
            }
        }

        /// <summary>
        /// Gets the first group item currently visible
        /// </summary>
        /// <param name="listview">the listview to run through</param>
        /// <returns>the GroupItem representing the visible header</returns>
        private GroupItem GetFirstVisibleGroupItem(ListView listview)
        {
            // With a header height of 28, the probe point is (5,33). A miss gives null, which
            // FindUpVisualTree returns unchanged.
            var result = VisualTreeHelper.HitTest(listview, new Point(5, _listviewHeaderHeight + 5));
            return FindUpVisualTree<GroupItem>(result?.VisualHit);
        }

        /// <summary>
        /// find the first parent visual element of type T
        /// </summary>
        /// <typeparam name="T">the type to look for</typeparam>
        /// <param name="initial">the inital dependency object</param>
        /// <returns>the visual parent of type T</returns>
        static private T FindUpVisualTree<T>(DependencyObject initial) where T : DependencyObject
        {
            var current = initial;

            // Matches the exact type through GetType, so subclasses of T are walked past. The walk
            // starts at initial itself and returns null at the root or for null input.
            while (current != null && current.GetType() != typeof(T))
            {
                current = VisualTreeHelper.GetParent(current);
            }

            return current as T;
        }
        #endregion
    }
}
