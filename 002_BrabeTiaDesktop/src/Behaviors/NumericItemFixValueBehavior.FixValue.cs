using System;
using System.Globalization;
using System.Windows.Controls;
using BrabeTia.MvvmApp.Models.ListModels;

namespace BrabeTia.Desktop.Behaviors
{
    /// <summary>
    /// Puts a left number field back to a value the model holds: text that is no number shows the
    /// model's value again, a number out of range is clamped by the model's setter. The model is
    /// told through ValueRestored (true: out of range, false: wrong value).
    /// </summary>
    public partial class NumericItemFixValueBehavior
    {
        private static readonly CultureInfo NumberCulture = CultureInfo.GetCultureInfo("en-US");

        private void FixValueForLong<T>(T model, TextBox textBox) where T : IValuedBorderedListItem<long>, IRestorableListItem
        {
            var valid = IsValidLong(textBox.Text) && long.TryParse(textBox.Text, out _);
            var value = valid ? long.Parse(textBox.Text) : 0;
            Fix(textBox, model, valid, value < model.Min || value > model.Max,
                () => model.ObservableValue = value, () => model.ObservableValue.ToString());
        }

        private void FixValueForRangedLong(RangeSliderListItemModel model, TextBox textBox)
        {
            var lower = IsLowerValueField(textBox);
            var valid = IsValidLong(textBox.Text) && long.TryParse(textBox.Text, out _);
            var value = valid ? long.Parse(textBox.Text) : 0;
            // The lower value may not pass the upper one, nor the upper one fall below the lower.
            var outOfRange = lower ? value < model.Min || value > model.ObservableValue : value < model.ObservableLowerValue || value > model.Max;
            Fix(textBox, model, valid, outOfRange,
                () => { if (lower) model.ObservableLowerValue = value; else model.ObservableValue = value; },
                () => (lower ? model.ObservableLowerValue : model.ObservableValue).ToString());
        }

        private void FixValueForFloating(SliderFloatingListItemModel model, TextBox textBox)
        {
            var valid = TryGetFloating(textBox.Text, model.Decimals, out var value);
            Fix(textBox, model, valid, value < model.Min || value > model.Max,
                () => model.ObservableValue = value, () => model.ObservableValue.ToString(NumberCulture));
        }

        private void FixValueForRangedFloating(RangeSliderFloatingListItemModel model, TextBox textBox)
        {
            var lower = IsLowerValueField(textBox);
            var valid = TryGetFloating(textBox.Text, model.Decimals, out var value);
            var outOfRange = lower ? value < model.Min || value > model.ObservableValue : value < model.ObservableLowerValue || value > model.Max;
            Fix(textBox, model, valid, outOfRange,
                () => { if (lower) model.ObservableLowerValue = value; else model.ObservableValue = value; },
                () => (lower ? model.ObservableLowerValue : model.ObservableValue).ToString(NumberCulture));
        }

        private static void Fix(TextBox textBox, IRestorableListItem model, bool valid, bool outOfRange, Action store, Func<string> shown)
        {
            if (valid)
                store();
            textBox.Text = shown();
            if (!valid || outOfRange)
                model.ValueRestored?.Invoke(valid);
        }

        /// <summary>
        /// A number with more decimals than allowed is rounded to them.
        /// </summary>
        private bool TryGetFloating(string text, long decimals, out double value)
        {
            value = 0;
            if (!IsValidFloating(text, (int)decimals, out _))
                return false;
            value = Math.Round(double.Parse(text, NumberStyles.Float, NumberCulture), (int)decimals);
            return true;
        }

        /// <summary>
        /// A ranged slider has two fields; the one bound to a LowerValue edits the lower value.
        /// </summary>
        private static bool IsLowerValueField(TextBox textBox) =>
            textBox.GetBindingExpression(TextBox.TextProperty)?.ParentBinding.Path?.Path.Contains("LowerValue") == true;
    }
}
