/*
 * Restricts what can be typed or pasted into a text box, a password box, or a list item template
 * that holds them. The character mode comes from bool properties or from the type of the
 * DataContext. On Loaded, OnInitialized collects the edit controls: either the attached control
 * itself, or the PasswordBox and TextBox inside a list item. It then hooks key, text-input, paste
 * and focus-loss handlers on each one. Typed and pasted text is checked by the validator for the
 * active mode; with no mode set, a UTF-8 byte limit taken from MaxLength applies instead. When
 * focus leaves, some list item models get their value checked and then either committed or
 * restored.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Utils;
using Microsoft.Xaml.Behaviors;

namespace BrabeTia.Desktop.Behaviors
{
    /// <summary>
    ///     CharacterValidatorBehavior is an attached behavior to TextBox in order to limit the possible inputs to the TextBox.
    /// </summary>
    public class CharacterValidatorBehavior : Behavior<Control>
    {
        /// <summary>
        /// Each mode flag defaults to false; when none of them and not SpecialText is set,
        /// IsDefaultTextBox treats the control as plain text limited by byte length.
        /// </summary>
        public static readonly DependencyProperty HexOnlyProperty = DependencyProperty.Register(nameof(HexOnly),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        public static readonly DependencyProperty PhoneOnlyProperty = DependencyProperty.Register(nameof(PhoneOnly),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        public static readonly DependencyProperty CidOnlyProperty = DependencyProperty.Register(nameof(CidOnly),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        public static readonly DependencyProperty SerialOnlyProperty = DependencyProperty.Register(nameof(SerialOnly),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        public static readonly DependencyProperty DigitsOnlyProperty = DependencyProperty.Register(nameof(DigitsOnly),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        public static readonly DependencyProperty FloatingOnlyProperty = DependencyProperty.Register(
            nameof(FloatingOnly), typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        /// <summary>
        /// Number of decimals passed to the floating-number check; it defaults to 1 and is cast to
        /// int when used.
        /// </summary>
        public static readonly DependencyProperty FloatingDecimalsProperty = DependencyProperty.Register(
            nameof(FloatingDecimals), typeof(long), typeof(CharacterValidatorBehavior), new PropertyMetadata(1L));

        public static readonly DependencyProperty SpecialTextProperty = DependencyProperty.Register(nameof(SpecialText),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        /// <summary>
        /// When true, the edit controls are searched for inside the attached control's visual tree
        /// instead of using the attached control itself.
        /// </summary>
        public static readonly DependencyProperty IsListViewItemProperty = DependencyProperty.Register(
            nameof(IsListViewItem),
            typeof(bool), typeof(CharacterValidatorBehavior), new PropertyMetadata(false));

        public bool HexOnly
        {
            get { return (bool) GetValue(HexOnlyProperty); }
            set { SetValue(HexOnlyProperty, value); }
        }

        public bool PhoneOnly
        {
            get { return (bool) GetValue(PhoneOnlyProperty); }
            set { SetValue(PhoneOnlyProperty, value); }
        }

        public bool CidOnly
        {
            get { return (bool) GetValue(CidOnlyProperty); }
            set { SetValue(CidOnlyProperty, value); }
        }

        public bool SerialOnly
        {
            get { return (bool) GetValue(SerialOnlyProperty); }
            set { SetValue(SerialOnlyProperty, value); }
        }

        public bool DigitsOnly
        {
            get { return (bool) GetValue(DigitsOnlyProperty); }
            set { SetValue(DigitsOnlyProperty, value); }
        }

        public bool FloatingOnly
        {
            get { return (bool) GetValue(FloatingOnlyProperty); }
            set { SetValue(FloatingOnlyProperty, value); }
        }

        public long FloatingDecimals
        {
            get { return (long) GetValue(FloatingDecimalsProperty); }
            set { SetValue(FloatingDecimalsProperty, value); }
        }

        public bool SpecialText
        {
            get { return (bool) GetValue(SpecialTextProperty); }
            set { SetValue(SpecialTextProperty, value); }
        }

        public bool IsListViewItem
        {
            get { return (bool) GetValue(IsListViewItemProperty); }
            set { SetValue(IsListViewItemProperty, value); }
        }

        /// <summary>
        /// Controls that carry the handlers; it stays empty until OnInitialized finds them, and a
        /// count of two marks a password item holding both a PasswordBox and a TextBox.
        /// </summary>
        private List<Control> AssociatedControls { get; set; }
        /// <summary>
        /// Shallow copy of the ListItemModel taken on Loaded, used by OnLostKeyboardFocus when the
        /// control's DataContext has become the disconnected placeholder.
        /// </summary>
        private object Context { get; set; }

        /// <summary>
        /// Wiring waits for Loaded because the inner controls of a list item can only be found once
        /// the visual tree is built.
        /// </summary>
        protected override void OnAttached()
        {
            base.OnAttached();
            AssociatedControls = new List<Control>();
            AssociatedObject.Loaded += OnInitialized;
        }

        /// <summary>
        /// Retry path for list items whose inner box was not found on Loaded: it unhooks itself so
        /// it runs once, then reruns OnInitialized, which hooks it again if the search still finds
        /// nothing.
        /// </summary>
        private void OnVisibilityChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if (AssociatedControls.Count == 0)
            {
                Thread.Sleep(100);
                AssociatedObject.IsVisibleChanged -= OnVisibilityChanged;
                OnInitialized(sender, new EventArgs());
            }
        }

        private void OnInitialized(object sender, EventArgs e)
        {
            // The copy is refreshed on every Loaded event, before the check for controls that are
            // already wired.
            if (AssociatedObject.DataContext is ListItemModel listItem)
            {
                Context = listItem.ShallowCopy();
            }

            // Controls are already wired from an earlier Loaded event.
            if (AssociatedControls.Count > 0)
            {
                return;
            }

            if (IsListViewItem)
            {
                // Password items hold a PasswordBox and a TextBox, so both are collected and
                // AssociatedControls then counts two.
                if (sender is Controls.TextItemPassword)
                {
                    var item = AssociatedObject.VisualDownwardSearch<PasswordBox>();
                    if (item != null)
                    {
                        AssociatedControls.Add(item);
                    }
                }

                var text = AssociatedObject.VisualDownwardSearch<TextBox>();
                if (text != null)
                {
                    AssociatedControls.Add(text);
                }
            }
            else
            {
                // Outside list mode the DataContext type can switch a mode on; these lines only
                // set flags to true and never clear a flag set in XAML.
                if (AssociatedObject.DataContext is HexTextListItemModel)
                {
                    HexOnly = true;
                }

                if (AssociatedObject.DataContext is SerialTextListItemModel)
                {
                    SerialOnly = true;
                }

                if (AssociatedObject.DataContext is TextNumericListItemModel)
                {
                    DigitsOnly = true;
                }

                AssociatedControls.Add(AssociatedObject);
            }

            // Nothing was found yet, so wiring is postponed until the control's visibility
            // changes.
            if (AssociatedControls.Count == 0)
            {
                AssociatedObject.IsVisibleChanged += OnVisibilityChanged;
                return;
            }

            foreach (var item in AssociatedControls)
            {
                item.KeyUp += OnKeyUp;
                item.PreviewKeyDown += OnPreviewKeyDown;
                item.PreviewTextInput += OnPreviewTextInput;
                item.LostKeyboardFocus += OnLostKeyboardFocus;
                DataObject.AddPastingHandler(item, OnPaste);
            }
        }

        /// <summary>
        /// Validates and commits the known list item models when an edit control loses focus; the
        /// checks use the model's Value, not the control's text.
        /// </summary>
        private void OnLostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            var context = (sender as Control).DataContext;
            var value = string.Empty;
            // A detached container reports the "{DisconnectedItem}" placeholder as its
            // DataContext, so the copy saved in OnInitialized stands in for it.
            if (string.Equals(string.Format("{0}", context), "{DisconnectedItem}"))
            {
                context = Context;
            }

            // For password items, moving focus between two elements with the same DataContext,
            // such as the PasswordBox and TextBox of one item, does not count as leaving the
            // field.
            if (sender is PasswordBox || context is PasswordTextListItemModel)
            {
                var oldFocus = e.OldFocus as FrameworkElement;
                var newFocus = e.NewFocus as FrameworkElement;
                if (newFocus?.DataContext == oldFocus?.DataContext)
                {
                    return;
                }
            }

            if (sender is PasswordBox pb)
            {
                value = pb.Password;
            }
            else if (sender is TextBox tb)
            {
                value = tb.Text;
            }

            // Empty port text is left alone. For example, with MinValue 1 and MaxValue 100, a
            // rejected "250" or "abc" becomes "100" and a rejected "0" becomes "1".
            if (context is TextNumericPortListItemModel portTextModel)
            {
                if (string.IsNullOrEmpty(portTextModel.Value))
                {
                    return;
                }

                if (!portTextModel.ValueRegexAction(portTextModel.Value))
                {
                    // Port value failing its check is clamped: above MaxValue gives MaxValue,
                    // anything else gives MinValue; text that does not parse as an int counts as above MaxValue.
                    portTextModel.Value = !int.TryParse(portTextModel.Value, out var port) || port > portTextModel.MaxValue
                        ? $"{portTextModel.MaxValue}"
                        : $"{portTextModel.MinValue}";

                    portTextModel.ValueRestored?.Invoke();
                }
            }

            // A valid key is committed through ValueChanged and an invalid one is restored; unlike
            // the port model, empty text is still passed to the check.
            if (context is SiaDc09EventKeyListItemModel siaDc09Key)
            {
                if (!siaDc09Key.ValueRegexAction(siaDc09Key.Value))
                {
                    siaDc09Key.ValueRestored?.Invoke();
                }
                else
                {
                    siaDc09Key.ValueChanged();
                }
            }

            // Empty operator text counts as valid and is committed, so clearing the field is
            // accepted.
            if (context is ProfileOperatorTextListItemModel profileOperatorTextModel)
            {
                if (string.IsNullOrEmpty(profileOperatorTextModel.Value) ||
                    profileOperatorTextModel.ValueRegexAction(profileOperatorTextModel.Value))
                {
                    profileOperatorTextModel.ValueChanged();
                }
                else
                {
                    profileOperatorTextModel.ValueRestored?.Invoke();
                }
            }
        }

        /// <summary>
        /// Shows the model's hint while the box is empty and hides it once the box has text,
        /// checked after each key release.
        /// </summary>
        private void OnKeyUp(object sender, KeyEventArgs e)
        {
            if ((sender as Control).DataContext is IHintItem context)
            {
                if (sender is TextBox textBox)
                {
                    context.HintObservable = string.IsNullOrEmpty(textBox.Text) ? context.Hint : string.Empty;
                }

                if (sender is PasswordBox passwordBox)
                {
                    context.HintObservable = string.IsNullOrEmpty(passwordBox.Password) ? context.Hint : string.Empty;
                }
            }
        }

        /// <summary>
        /// Space is blocked in every restricted mode, separately from the character checks in
        /// OnPreviewTextInput.
        /// </summary>
        private void OnPreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (HexOnly || DigitsOnly || PhoneOnly || SerialOnly || CidOnly || FloatingOnly)
            {
                e.Handled = e.Key == Key.Space;
            }
        }

        /// <summary>
        /// Each enabled mode overwrites e.Handled in turn, so when several flags are set the last
        /// check that runs decides; the byte-length check runs only when no flag is set.
        /// </summary>
        private void OnPreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            if (HexOnly)
            {
                e.Handled = !IsValidHex(e.Text);
            }

            if (PhoneOnly)
            {
                e.Handled = !IsValidPhone(e.Text);
            }

            if (CidOnly)
            {
                e.Handled = !IsValidCidCode(e.Text);
            }

            if (SerialOnly)
            {
                e.Handled = !IsValidSerial(e.Text);
            }

            if (DigitsOnly)
            {
                e.Handled = !IsValidDigits(e.Text);
            }

            if (FloatingOnly)
            {
                // Validation uses the full text the box would hold after the insertion; a non-null
                // result from the helper also blocks the keystroke, and unlike OnPaste the result
                // is not written to the box.
                if (sender is TextBox textBox)
                {
                    var valid = IsValidFloatingElement(textBox.Text, e.Text, textBox.SelectionStart,
                        textBox.SelectionLength, out var result);
                    e.Handled = !valid || result != null;
                }
                else
                {
                    e.Handled = !IsValidFloating(e.Text, out _);
                }
            }

            // When IsTextByteLengthValid has already written the fitted text itself, it returns
            // false, so marking the event handled stops the original input from being inserted a
            // second time.
            if (IsDefaultTextBox())
            {
                e.Handled = !IsTextByteLengthValid(e.Text);
            }
        }

        /// <summary>
        /// Checks pasted text with the same validators as typed text; any failing check cancels the
        /// paste, and data without a text format is always cancelled.
        /// </summary>
        private void OnPaste(object sender, DataObjectPastingEventArgs e)
        {
            if (e.DataObject.GetDataPresent(DataFormats.Text))
            {
                var pastedText = Convert.ToString(e.DataObject.GetData(DataFormats.Text));
                if (HexOnly && !IsValidHex(pastedText))
                {
                    e.CancelCommand();
                }

                if (PhoneOnly && !IsValidPhone(pastedText))
                {
                    e.CancelCommand();
                }

                if (CidOnly && !IsValidCidCode(pastedText))
                {
                    e.CancelCommand();
                }

                if (SerialOnly && !IsValidSerial(pastedText))
                {
                    e.CancelCommand();
                }

                if (DigitsOnly && !IsValidDigits(pastedText))
                {
                    e.CancelCommand();
                }

                if (FloatingOnly)
                {
                    if (sender is TextBox textBox)
                    {
                        var valid = IsValidFloatingElement(textBox.Text, pastedText, textBox.SelectionStart,
                            textBox.SelectionLength, out var result);
                        if (!valid)
                        {
                            e.CancelCommand();
                        }

                        // A non-null result replaces the paste: the command is cancelled and the
                        // helper's text is written into the box directly.
                        if (result != null)
                        {
                            e.CancelCommand();
                            textBox.Text = result;
                        }
                    }
                    else
                    {
                        if (!IsValidFloating(pastedText, out _))
                        {
                            e.CancelCommand();
                        }
                    }
                }

                if (IsDefaultTextBox() && !IsTextByteLengthValid(pastedText))
                {
                    e.CancelCommand();
                }
            }
            else
            {
                e.CancelCommand();
            }

            // no cancel and if hint possibility
            if (!e.CommandCancelled)
            {
                if ((sender as Control).DataContext is IHintItem context)
                {
                    // The hint is cleared because the paste is about to add text to the box.
                    context.HintObservable = string.Empty;
                }
            }
        }

        /// <summary>
        /// Removes the key, text-input and paste handlers from the collected controls.
        /// </summary>
        protected override void OnDetaching()
        {
            base.OnDetaching();
            foreach (var item in AssociatedControls)
            {
                item.KeyUp -= OnKeyUp;
                item.PreviewKeyDown -= OnPreviewKeyDown;
                item.PreviewTextInput -= OnPreviewTextInput;
                DataObject.RemovePastingHandler(item, OnPaste);
            }
        }

        /// <summary>
        ///     IsTextByteLengthValid test if added text with another text in TextBox has limited length,
        ///     which we set on textbox -> MaxLength property
        /// </summary>
        /// <param name="addedText"></param>
        /// <returns></returns>
        private bool IsTextByteLengthValid(string addedText)
        {
            // Line breaks are dropped before measuring, and input that is empty after that is
            // rejected, so a newline-only paste adds nothing.
            addedText = addedText.Replace("\r", string.Empty).Replace("\n", string.Empty);
            if (string.IsNullOrEmpty(addedText))
            {
                return false;
            }

            // The limit is counted in UTF-8 bytes, not characters, and MaxLength is used as the
            // byte limit.
            var addedTextByteLength = Encoding.UTF8.GetBytes(addedText).Length;
            var textBox = AssociatedControls.OfType<TextBox>().FirstOrDefault();
            if (textBox != null && textBox.IsKeyboardFocusWithin)
            {
                // In a password item the TextBox is not limited here.
                if (AssociatedControls.Count == 2)
                {
                    return true;
                }

                var text = textBox.Text;
                var maxByteLength = textBox.MaxLength;
                var byteLength = Encoding.UTF8.GetBytes(text).Length;
                var selectionStart = textBox.SelectionStart;
                var selectionLength = textBox.SelectionLength;
                if (selectionStart == maxByteLength)
                {
                    return false; // caret on end of text, no availability for new text input
                }

                // Fast path for one typed character with no selection: for example, "abc" (3
                // bytes) with MaxLength 4 accepts "d" but rejects "é", which takes 2 bytes.
                if (addedText.Length == 1 && selectionLength == 0)
                {
                    return byteLength + addedTextByteLength <= maxByteLength;
                }

                // Other input is fitted into the byte limit by the helper and written straight
                // into the box; the method then falls through and returns false, so the caller
                // cancels the original input.
                var resultText = GaltaLio.Utils.Functions.AddedTextToFixedByteLength(text, addedText,
                    selectionStart, selectionLength, maxByteLength);
                textBox.Text = resultText;
                textBox.SelectAll();
                textBox.SelectedText = resultText;

                // set caret to end of insert
                var newCaret = selectionStart + selectionLength + addedText.Length;
                // For example, a selection start of 2, a selection length of 3 and pasted "xy" put
                // the caret at 7, or at the end of the text if the result is shorter than that.
                textBox.Select(newCaret > resultText.Length ? resultText.Length : newCaret, 0);
            }

            var passwordBox = AssociatedControls.OfType<PasswordBox>().FirstOrDefault();
            if (passwordBox != null && passwordBox.IsKeyboardFocusWithin)
            {
                // A PasswordBox on its own is not limited here; only a password item with two
                // controls is.
                if (AssociatedControls.Count < 2)
                {
                    return true;
                }

                var text = passwordBox.Password;
                var maxByteLength = passwordBox.MaxLength;
                var textBytesLength = Encoding.UTF8.GetBytes(text).Length;

                // password hack - get position of selection range on with selected text (mark with mouse or not selected at all)
                var selection =
                    (TextSelection) typeof(PasswordBox).GetProperty("Selection",
                            System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                        .GetMethod.Invoke(passwordBox, null);
                // PasswordBox exposes no public selection, so the internal Selection property and
                // its ITextRange Start and End positions are read by reflection, and each Offset
                // gives a character index.
                var interf = selection.GetType().GetInterfaces().Where(x => x.Name == "ITextRange").FirstOrDefault();
                var startTextPosition =
                    interf.GetProperty("Start").GetMethod.Invoke(selection, null); // start of selection
                var endTextPosition =
                    interf.GetProperty("End").GetMethod.Invoke(selection, null); // end of selection

                // get caret index, if no text selected, this will set in selection start 
                var offsetMethod = startTextPosition.GetType()
                    .GetProperty("Offset",
                        System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetMethod;
                var caretPositionStart = (int) offsetMethod.Invoke(startTextPosition, null);
                var caretPositionEnd = (int) offsetMethod.Invoke(endTextPosition, null);
                var selectionLength = caretPositionEnd - caretPositionStart;

                // The caret is already at the limit, so there is no room for more input.
                if (caretPositionStart == maxByteLength)
                {
                    return false;
                }

                if (addedText.Length == 1 && selectionLength == 0 &&
                    textBytesLength + addedTextByteLength <= maxByteLength)
                {
                    return true;
                }


                // As in the TextBox branch, the fitted text is written directly and the method
                // ends by returning false to cancel the original input.
                var resultText = Functions.AddedTextToFixedByteLength(text, addedText,
                    caretPositionStart, selectionLength, maxByteLength);
                passwordBox.Password = resultText;
                // When the text grew, the caret goes one past the old length, so "abc" becoming
                // "abcd" gives 4; otherwise it stays at the selection start, or moves to 1 if that
                // was 0.
                var caret = text.Length < resultText.Length
                    ? text.Length + 1
                    : caretPositionStart == 0
                        ? 1
                        : caretPositionStart;
                // Select is not public on PasswordBox, so it is also called by reflection.
                passwordBox.GetType()
                    .GetMethod("Select", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(passwordBox, new object[] {caret, 0});
            }

            return false;
        }

        /// <summary>
        /// SpecialText turns off the byte-length check without turning on any character check.
        /// </summary>
        private bool IsDefaultTextBox()
        {
            return !HexOnly && !DigitsOnly && !PhoneOnly && !CidOnly && !SerialOnly && !FloatingOnly && !SpecialText;
        }

        #region regex testing

        private bool IsValidSerial(string newText)
        {
            return Functions.IsWirelessDeviceSerialNumberCharacter(newText);
        }

        private bool IsValidPhone(string newText)
        {
            return Functions.IsOnlyPhoneCharacters(newText);
        }

        private bool IsValidHex(string newText)
        {
            return Functions.IsOnlyHexCharacters(newText);
        }

        private bool IsValidDigits(string newText)
        {
            return GaltaLio.Utils.Functions.IsOnlyDigits(newText);
        }

        private bool IsValidCidCode(string newText)
        {
            return Functions.IsOnlyDcCidCharacters(newText);
        }

        /// <summary>
        /// FloatingDecimals is cast to int for the helper.
        /// </summary>
        private bool IsValidFloating(string newText, out string result)
        {
            return Functions.IsFloatingNumber(newText, out result, (int) FloatingDecimals);
        }

        /// <summary>
        /// Builds the text the box would contain after the edit; for example, old text "1.5", caret
        /// 1, selection 2 and new text "2" give "12".
        /// </summary>
        private bool IsValidFloatingElement(string oldText, string newText, int caretStart, int selectionLength,
            out string result)
        {
            result = null;
            // The selected text is replaced by the new input before the whole string is validated.
            var validated = oldText.Remove(caretStart, selectionLength).Insert(caretStart, newText);
            // A typed dot is accepted when the resulting text has exactly one dot, skipping the
            // decimals check, so typing "." at the end of "12" passes as "12.".
            if (newText.Length == 1 && newText[0] == '.')
            {
                return validated.Count(c => c == '.') == 1;
            }

            return IsValidFloating(validated, out result);
        }

        #endregion
    }
}
