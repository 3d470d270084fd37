/*
 * Attached properties that let a PasswordBox take part in data binding through BoundPassword,
 * since its Password is not a dependency property. Setting BoundPassword copies the value into the
 * box. When Enabled is true, a PasswordChanged handler copies typed text back into BoundPassword.
 * The private UpdatingPassword flag marks that write-back, so the change callback it triggers does
 * not write the same text into the box again. Enabled must be set on the box for edits to flow
 * back.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Utils
{
    public static class PasswordBoxAssistant
    {
        #region Enabled
        /// <summary>
        /// Attached to the PasswordBox itself; changing it attaches or detaches the PasswordChanged
        /// handler.
        /// </summary>
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled",
                typeof(bool), typeof(PasswordBoxAssistant), new UIPropertyMetadata(false, OnEnabledChanged));


        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }
        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }
        #endregion


        #region UpdatingPassword
        /// <summary>
        /// Re-entrancy flag kept per box and set only while HandlePasswordChanged pushes text into
        /// BoundPassword.
        /// </summary>
        private static readonly DependencyProperty UpdatingPassword =
                DependencyProperty.RegisterAttached("UpdatingPassword",
                typeof(bool), typeof(PasswordBoxAssistant), new PropertyMetadata(false));

        #endregion UpdatingPassword

        #region BoundPassword
        public static readonly DependencyProperty BoundPassword =
            DependencyProperty.RegisterAttached("BoundPassword",
                typeof(string), typeof(PasswordBoxAssistant), new PropertyMetadata(string.Empty, OnBoundPasswordChanged));
        private static bool GetUpdatingPassword(DependencyObject dp)
        {
            return (bool)dp.GetValue(UpdatingPassword);
        }
        private static void SetUpdatingPassword(DependencyObject dp, bool value)
        {
            dp.SetValue(UpdatingPassword, value);
        }
        public static string GetBoundPassword(DependencyObject dp)
        {

            return (string)dp.GetValue(BoundPassword);
        }
        public static void SetBoundPassword(DependencyObject dp, string value)
        {
            dp.SetValue(BoundPassword, value);
        }

        #endregion


        private static void OnEnabledChanged(
            DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Enabling reuses the bound-password path with an empty new value. That clears the box
            // and then attaches or detaches the handler according to the new Enabled value.
            OnBoundPasswordChanged(d, new DependencyPropertyChangedEventArgs(BoundPassword, "", ""));
        }

        private static void OnBoundPasswordChanged(
            DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            PasswordBox box = d as PasswordBox;

            // only handle this event when the property is attached to a PasswordBox
            if (box == null)
            {
                return;
            }

            // The handler is always removed first, so repeated callbacks never subscribe it twice,
            // and disabling leaves it detached.
            box.PasswordChanged -= HandlePasswordChanged;

            string newPassword = (string)e.NewValue;

            // Skipped during write-back, when the box already holds this text.
            if (!GetUpdatingPassword(box))
            {
                box.Password = newPassword;
            }

            if (GetEnabled(box))
            {
                box.PasswordChanged += HandlePasswordChanged;
            }
        }

        private static void HandlePasswordChanged(object sender, RoutedEventArgs e)
        {
            var box = sender as PasswordBox;
            if (box != null)
            {
                // set a flag to indicate that we're updating the password
                SetUpdatingPassword(box, true);
                // push the new password into the BoundPassword property
                SetBoundPassword(box, box.Password);
                // Cleared straight after the write-back, because BoundPassword's change callback
                // runs synchronously inside SetBoundPassword.
                SetUpdatingPassword(box, false);
            }
        }
    }
}
