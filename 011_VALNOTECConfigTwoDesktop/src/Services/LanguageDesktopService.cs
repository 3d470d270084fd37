/*
 * Applies a chosen culture to the calling thread and to WPF's Language property, so formatting and
 * localized text follow it, and reports the current language by culture name.
 */
using System.Globalization;
using System.Threading;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Threading;
using GaltaLio.Domain.Localization;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class LanguageDesktopService: LanguageServiceBase
    {
        private static bool _languageMetadataOverridden;
        public override Language GetCurrentLanguage()
        {
            // Dispatcher.CurrentDispatcher belongs to the calling thread, so this reads the
            // caller's own culture name, for example "de-DE", and maps it through
            // GetLanguageByName.
            string currentLocale = Dispatcher.CurrentDispatcher.Thread.CurrentCulture.Name;
            Language lang = GetLanguageByName(currentLocale);
            return lang;
        }

        protected override void UpdateCulture(CultureInfo cultureInfo)
        {
            // One chained assignment sets the culture, the UI culture and the default culture for
            // threads created later.
            Dispatcher.CurrentDispatcher.Thread.CurrentCulture = Dispatcher.CurrentDispatcher.Thread.CurrentUICulture = CultureInfo.DefaultThreadCurrentCulture = cultureInfo;
            // The thread culture was just set, so CurrentCulture here equals cultureInfo and the
            // tag matches it.
            XmlLanguage xmlLanguage = XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.IetfLanguageTag);
            // OverrideMetadata may be called only once per type. The first call therefore sets the
            // default Language for all FrameworkElements, and later calls assign it to each open
            // window instead. The static flag covers all instances.
            if (!_languageMetadataOverridden)
            {
                FrameworkElement.LanguageProperty.OverrideMetadata(typeof(FrameworkElement),
                    new FrameworkPropertyMetadata(xmlLanguage));
                _languageMetadataOverridden = true;
            }
            else if (Application.Current != null)
            {
                foreach (Window window in Application.Current.Windows)
                {
                    window.Language = xmlLanguage;
                }
            }
        }
    }
}
