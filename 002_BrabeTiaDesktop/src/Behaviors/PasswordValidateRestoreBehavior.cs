/*
 * Behavior that checks a password item's TextBox or PasswordBox when it loses focus, or when
 * Return is pressed in it. If the model's regex check fails, the box is reset to the last proper
 * value. The PasswordTextListItemModel comes from the DataContext of the TextItemPassword
 * ancestor. When focus moves between elements that share a DataContext, the text is stored without
 * the check. After a restore, static flags on ValidatorAssistant decide whether the model's
 * ValueRestored callback runs now, is kept as LastSkippedAction, or is skipped once.
 */
using BrabeTia.Desktop.Controls;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using Microsoft.Xaml.Behaviors;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class PasswordValidateRestoreBehavior : Behavior<FrameworkElement>
    {
        protected override void OnAttached()
        {
            base.OnAttached();
            AssociatedObject.PreviewKeyDown += OnPreviewKeyDown;
            AssociatedObject.PreviewLostKeyboardFocus += OnLostKeyboardFocus;
        }

        private void OnPreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Source is TextBox || e.Source is PasswordBox)
            {
                if (e.Key == Key.Return)
                {
                    // Return becomes a synthetic focus-loss event with the box as old focus and no
                    // new focus. With NewFocus null, enterElement's DataContext is null and
                    // differs from the box's, so the text counts as changed and gets checked.
                    KeyboardFocusChangedEventArgs newEvent = new KeyboardFocusChangedEventArgs(e.KeyboardDevice, 0, e.Source as IInputElement, null)
                    {
                        RoutedEvent = UIElement.PreviewLostKeyboardFocusEvent,
                        Source = e.Source
                    };

                    // Called directly rather than raised, so only this handler sees the synthetic
                    // event.
                    OnLostKeyboardFocus(sender, newEvent);
                }
            }
        }

        private void OnLostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            bool textChanged = true;
            TextBox textBox = e.Source as TextBox;
            PasswordBox passwordBox = e.Source as PasswordBox;
            PasswordTextListItemModel textBoxModel = textBox?.VisualParentSearch<TextItemPassword>()?.DataContext as PasswordTextListItemModel;
            PasswordTextListItemModel pwBoxModel = passwordBox?.VisualParentSearch<TextItemPassword>()?.DataContext as PasswordTextListItemModel;
            FrameworkElement leaveElement = e.OldFocus as FrameworkElement;
            FrameworkElement enterElement = e.NewFocus as FrameworkElement;
            // Focus that moves between elements sharing one DataContext skips the regex check;
            // this includes both focuses being null.
            if (enterElement?.DataContext == leaveElement?.DataContext)
            {
                textChanged = false;
            }
            else if (leaveElement is CheckBox && leaveElement.DataContext is PasswordTextListItemModel)
            {
                textBox = leaveElement.Parent.VisualDownwardSearch<TextBox>();
                passwordBox = leaveElement.Parent.VisualDownwardSearch<PasswordBox>();
                textBoxModel = leaveElement.VisualParentSearch<TextItemPassword>()?.DataContext as PasswordTextListItemModel;
                pwBoxModel = leaveElement.VisualParentSearch<TextItemPassword>()?.DataContext as PasswordTextListItemModel;
            }

            bool textRestored = false;
            if (textBoxModel != null && textBox != null)
            {
                if (textChanged)
                {
                    // On failure, the model goes back to LastProperValue and the TextBox shows the
                    // model's Value; on success, Value is assigned to itself.
                    if (!textBoxModel.ValueRegexAction.Invoke(textBox.Text))
                    {
                        textBoxModel.SetAnyValue(textBoxModel.LastProperValue);
                        textBox.Text = textBoxModel.Value;
                        textRestored = true;
                    }
                    else
                    {
                        textBoxModel.Value = textBoxModel.Value;
                    }
                }
                else
                {
                    textBoxModel.SetAnyValue(textBox.Text);
                }
            }
            if (pwBoxModel != null && passwordBox != null)
            {
                if (textChanged)
                {
                    if (!pwBoxModel.ValueRegexAction.Invoke(passwordBox.Password))
                    {
                        pwBoxModel.SetAnyValue(pwBoxModel.LastProperValue);
                        // A failed password is reset from LastProperValue directly; a valid
                        // password is written to Value.
                        passwordBox.Password = pwBoxModel.LastProperValue;
                        textRestored = true;
                    }
                    else
                    {
                        pwBoxModel.Value = passwordBox.Password;
                    }
                }
                else
                {
                    pwBoxModel.SetAnyValue(passwordBox.Password);
                }
            }
            if (textRestored)
            {

                // A pending skip absorbs exactly this one restore: the flag is cleared and no
                // callback runs.
                if (ValidatorAssistant.SkipNextErrorInfo)
                {
                    ValidatorAssistant.SkipNextErrorInfo = false;
                    return;
                }

                // If the new focus is on the saving item and that element's Tag is "shortcut", the
                // restore callback is stored, the text box model's first, and the next restore is
                // skipped.
                if (ValidatorAssistant.FocusedOnSavingItem?.Invoke(enterElement?.DataContext)==true)
                {
                    if (enterElement?.Tag as string == "shortcut")
                    {
                        ValidatorAssistant.LastSkippedAction = textBoxModel?.ValueRestored ?? pwBoxModel?.ValueRestored;
                        ValidatorAssistant.SkipNextErrorInfo = true;
                        return;
                    }
                }

                // Only one callback runs: the text box model's if it exists, otherwise the
                // password box model's.
                if (textBoxModel != null)
                {
                    textBoxModel.ValueRestored?.Invoke();
                    return;
                }
                pwBoxModel?.ValueRestored?.Invoke();
            }
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();
            AssociatedObject.PreviewKeyDown -= OnPreviewKeyDown;
            AssociatedObject.PreviewLostKeyboardFocus -= OnLostKeyboardFocus;
        }
    }
}
