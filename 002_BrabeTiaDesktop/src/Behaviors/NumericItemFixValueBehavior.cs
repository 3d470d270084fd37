/*
 * Behavior for a TextBox that corrects the typed value when the box loses keyboard focus, using
 * the model bound to an enclosing control. Three handlers listen to the same event. The first
 * looks for a NumericItem ancestor with a NumericListItemModel; the other two look for a Grid
 * ancestor with a SliderListItemModel or a SliderFloatingListItemModel. A handler returns early
 * when its model type is absent, and range slider models go to the ranged FixValue variants.
 */
using BrabeTia.Desktop.Controls;
using BrabeTia.MvvmApp.Models.ListModels;
using Microsoft.Xaml.Behaviors;
using System;
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Behaviors
{
    public partial class NumericItemFixValueBehavior : Behavior<TextBox>
    {
        protected override void OnAttached()
        {
            base.OnAttached();
            // All three handlers share the event; each one searches for its own ancestor and model
            // type.
            AssociatedObject.LostKeyboardFocus += OnLostKeyboardFocusNumeric;
            AssociatedObject.LostKeyboardFocus += OnLostKeyboardFocusSlider;
            AssociatedObject.LostKeyboardFocus += OnLostKeyboardFocusSliderFloating;
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();
            // Removes the same three handlers, so the detached TextBox no longer triggers any
            // fixes.
            AssociatedObject.LostKeyboardFocus -= OnLostKeyboardFocusNumeric;
            AssociatedObject.LostKeyboardFocus -= OnLostKeyboardFocusSlider;
            AssociatedObject.LostKeyboardFocus -= OnLostKeyboardFocusSliderFloating;
        }

        private void OnLostKeyboardFocusNumeric(Object sender, RoutedEventArgs e)
        {
            // Uses e.Source rather than sender, so the routed source decides which TextBox is
            // fixed.
            TextBox textBox = e.Source as TextBox;
            NumericListItemModel model = textBox?.VisualParentSearch<NumericItem>()?.DataContext as NumericListItemModel;
            if (model == null || textBox == null)
            {
                return;
            }
            FixValueForLong(model, textBox);
        }

        private void OnLostKeyboardFocusSlider(Object sender, RoutedEventArgs e)
        {
            TextBox textBox = e.Source as TextBox;
            // Uses a Grid ancestor's DataContext; if it is not a slider model, this handler does
            // nothing.
            SliderListItemModel model = textBox?.VisualParentSearch<Grid>()?.DataContext as SliderListItemModel;
            if (model == null || textBox == null)
            {
                return;
            }
            // Range sliders get the ranged fix; any other slider model gets the single-value fix.
            if (model is RangeSliderListItemModel rangeSlider)
            {
                FixValueForRangedLong(rangeSlider, textBox);
            }
            else
            {
                FixValueForLong(model, textBox);
            }
        }

        private void OnLostKeyboardFocusSliderFloating(Object sender, RoutedEventArgs e)
        {
            TextBox textBox = e.Source as TextBox;
            SliderFloatingListItemModel model = textBox?.VisualParentSearch<Grid>()?.DataContext as SliderFloatingListItemModel;
            if (model == null || textBox == null)
            {
                return;
            }
            if (model is RangeSliderFloatingListItemModel rangeSlider)
            {
                FixValueForRangedFloating(rangeSlider, textBox);
            }
            else
            {
                FixValueForFloating(model, textBox);
            }
        }

        private bool IsValidLong(string newText)
        {
            return GaltaLio.Utils.Functions.IsOnlyDigits(newText);
        }

        /// <summary>
        /// Passes the decimals count through and returns the helper's output text in result.
        /// </summary>
        private bool IsValidFloating(string newText, int decimals, out string result)
        {
            return GaltaLio.Utils.Functions.IsFloatingNumber(newText, out result, decimals);
        }
    }
}
