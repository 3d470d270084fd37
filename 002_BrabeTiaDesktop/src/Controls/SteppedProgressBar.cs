/*
 * Draws a horizontal bar of coloured segments, with a right-aligned overlay on top of the part
 * beyond the current value. Setting StepItems clears and rebuilds the segments, one star-sized
 * column per item weighted by its Length, and stores the sum of lengths in total. Setting Value
 * then sizes the overlay from total and the bar's current width. Because the two handlers share
 * total, Value should be set after StepItems. With total at 0 the overlay spans the whole width,
 * as it does on Loaded.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace BrabeTia.Desktop.Controls
{
    public class SteppedProgressBar : Border
    {
        private const int RadiusSize = 4;

        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(int), typeof(SteppedProgressBar), new PropertyMetadata(0));
        public int Value
        {
            get => (int)GetValue(ValueProperty);
            set => SetValue(ValueProperty, value);
        }

        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register("Maximum", typeof(int), typeof(SteppedProgressBar), new PropertyMetadata(100));
        public int Maximum
        {
            get => (int)GetValue(MaximumProperty);
            set => SetValue(MaximumProperty, value);
        }

        public static readonly DependencyProperty StepItemsProperty = DependencyProperty.Register("StepItems", typeof(System.Collections.Generic.IEnumerable<MvvmApp.Models.ValueBarStep>), typeof(SteppedProgressBar), new PropertyMetadata(null));
        public System.Collections.Generic.IEnumerable<MvvmApp.Models.ValueBarStep> StepItems
        {
            get => (System.Collections.Generic.IEnumerable<MvvmApp.Models.ValueBarStep>)GetValue(StepItemsProperty);
            set => SetValue(StepItemsProperty, value);
        }

        /// <summary>
        /// Sum of all step Lengths from the last StepItems rebuild; 0 when there are none.
        /// </summary>
        int total;
        readonly Grid layoutGrid = new Grid();
        readonly Grid stepsGrid = new Grid();
        readonly Grid overlayGrid = new Grid();

        public SteppedProgressBar()
        {
            this.BorderThickness = new Thickness(0);
            this.BorderBrush = Brushes.Transparent;
            this.Child = layoutGrid;

            layoutGrid.Children.Add(stepsGrid);
            // The overlay is added after the steps so it is drawn on top of them.
            layoutGrid.Children.Add(overlayGrid);

            overlayGrid.HorizontalAlignment = HorizontalAlignment.Right;
            overlayGrid.Background = Brushes.Transparent;

            layoutGrid.Background = Brushes.Transparent;
            stepsGrid.Background = Brushes.Transparent;

            this.Loaded += SteppedProgressBar_Loaded;

            DependencyPropertyDescriptor.FromProperty(ValueProperty, typeof(SteppedProgressBar))
                .AddValueChanged(this, (o, e) =>
                {
                    // The overlay width is the unfilled share of the bar, clamped at 0. Example:
                    // lengths 30, 50 and 20 give total 100; with Value 40 and width 200 the
                    // overlay is 200 × 60 / 100 = 120, leaving the left 80 uncovered.
                    overlayGrid.Width = total != 0 ? Math.Max(0, layoutGrid.ActualWidth * ((total - Value) / (double)total)) : Math.Max(0, layoutGrid.ActualWidth);
                });

            DependencyPropertyDescriptor.FromProperty(StepItemsProperty, typeof(SteppedProgressBar))
                .AddValueChanged(this, (o, e) =>
                {
                    stepsGrid.Children.Clear();
                    stepsGrid.ColumnDefinitions.Clear();

                    total = 0;
                    if (StepItems != null && StepItems.Any())
                    {
                        foreach (var stepItem in StepItems)
                        {
                            // The column count before this item is added equals its position,
                            // which GetRadius takes as its index.
                            var radius = GetRadius(stepItem, stepsGrid.ColumnDefinitions.Count);
                            total += stepItem.Length;

                            // A negative Length gives a zero-width column.
                            var stepColumnDefinition = new ColumnDefinition()
                            {
                                Width = new GridLength((stepItem.Length < 0 ? 0 : stepItem.Length), GridUnitType.Star),
                            };
                            stepsGrid.ColumnDefinitions.Add(stepColumnDefinition);

                            var stepGrid = new Grid();
                            stepGrid.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
                            stepGrid.Margin = new Thickness(0, 1, 0, 1);
                            stepGrid.Background = Brushes.Transparent;

                            // ColorData holds alpha, red, green and blue in that order, as
                            // FromArgb takes them.
                            var step = new Border()
                            {
                                Background = new SolidColorBrush(Color.FromArgb(stepItem.ColorData[0], stepItem.ColorData[1], stepItem.ColorData[2], stepItem.ColorData[3])),
                                CornerRadius = radius,
                                Height = 13
                            };

                            stepGrid.Children.Add(step);

                            // The column comes from the item's own Index, not its place in the
                            // loop, so Indexes need to run 0, 1, 2… in StepItems order.
                            Grid.SetColumn(stepGrid, stepItem.Index);
                            stepsGrid.Children.Add(stepGrid);
                        }
                    }
                });
        }

        private void SteppedProgressBar_Loaded(object sender, RoutedEventArgs e)
        {
            overlayGrid.Width = layoutGrid.ActualWidth;
        }

        /// <summary>
        /// Rounds the outer ends of the bar. Left corners are rounded when at most one item up to
        /// and including this one has a positive Length. Right corners are rounded when few enough
        /// items from here on have both a positive Length and non-zero alpha. The limit is 1 if the
        /// last item with non-zero alpha has Length 0, and 2 otherwise, including when no item has
        /// alpha. ElementAt enumerates StepItems again, so the sequence must yield the same items
        /// each time.
        /// </summary>
        private CornerRadius GetRadius(MvvmApp.Models.ValueBarStep step, int index)
        {
            var stepItemsValid = 0;
            for (var i = 0; i <= index; i++)
            {
                if (StepItems.ElementAt(i).Length > 0)
                    stepItemsValid++;
            }

            var leftCorner = stepItemsValid <= 1;

            var validRightSteps = 0;
            // Find last defined step
            MvvmApp.Models.ValueBarStep rightStepItem = null;
            for (int i = index; i < StepItems.Count(); i++)
            {
                var stepItem = StepItems.ElementAt(i);
                var isDefined = stepItem.ColorData[0] > 0;

                if (stepItem.Length > 0 && isDefined)
                    validRightSteps++;

                if (isDefined)
                    rightStepItem = stepItem;
            }

            // Example with lengths 30, 50, 20, all opaque: index 0 counts 3 against a limit of 2,
            // so only its left corners are rounded; index 2 counts 1 and gets right corners.
            var rightCorner = validRightSteps <= (rightStepItem?.Length == 0 ? 1 : 2);

            // CornerRadius takes top-left, top-right, bottom-right, bottom-left, so (4, 0, 0, 4)
            // rounds the left end only.
            if (leftCorner && rightCorner)
                return new CornerRadius(RadiusSize);
            else if (leftCorner && !rightCorner)
                return new CornerRadius(RadiusSize, 0, 0, RadiusSize);
            else if (!leftCorner && rightCorner)
                return new CornerRadius(0, RadiusSize, RadiusSize, 0);

            return new CornerRadius(0);
        }
    }
}
