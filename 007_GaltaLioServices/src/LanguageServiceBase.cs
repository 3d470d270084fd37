/*
 * Keeps a fixed list of six supported languages and the shared logic for choosing one, while
 * subclasses decide how the current language is read and how a culture is applied. SetLanguage
 * resolves a possibly partial shortcut against the list through GetFullShortCut, builds a
 * CultureInfo from the match and passes it to UpdateCulture. SetDefaultLanguage sends the first
 * list entry through the same path.
 */
using GaltaLio.Domain.Localization;
using GaltaLio.Resources;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace GaltaLio.Services
{
    public abstract class LanguageServiceBase : ILanguageService
    {
        /// <summary>
        /// List order matters: the first entry, en-GB, is the default for SetDefaultLanguage and
        /// the fallback of GetLanguageByName.
        /// </summary>
        protected readonly ICollection<Language> _availableLanguages = new List<Language>
        {
            new Language
            {
                Shortcut = "en-GB",
                Name = "English"
            },
            new Language
            {
                Shortcut = "pl-PL",
                Name = "Polski"
            },
            new Language
            {
                Shortcut = "pt",
                Name = "Portuguesa"
            },
            new Language
            {
                Shortcut = "es",
                Name = "Español"
            },
            new Language
            {
                Shortcut = "it",
                Name = "Italiano"
            },
            new Language
            {
                Shortcut = "tr",
                Name = "Türkçe"
            },
        };

        public ICollection<Language> GetAvailableLanguages()
        {
            return _availableLanguages;
        }

        /// <summary>
        /// Changes language of the configuration service
        /// </summary>
        /// <param name="shortCut">Preferred language shortcut</param>
        public void SetLanguage(string shortCut)
        {
            // A null shortcut re-applies the subclass's current language instead of failing.
            if (shortCut == null)
            {
                shortCut = GetCurrentLanguage().Shortcut;
            }

            string fullShortCut = GetFullShortCut(shortCut);

            // Any shortcut that no listed language contains ends here with an exception, so
            // UpdateCulture only ever receives a listed culture.
            if (fullShortCut == null)
            {
                throw new ArgumentException(Resource.WrongLanguageShortcut);
            }

            var cultureInfo = new System.Globalization.CultureInfo(fullShortCut);
            UpdateCulture(cultureInfo);
        }

        public Language GetLanguage(string shortCut)
        {
            // Requires an exact match, unlike GetFullShortCut, and returns null for an unknown
            // shortcut.
            return _availableLanguages.Where(e => e.Shortcut == shortCut).SingleOrDefault();
        }

        /// <summary>
        /// Sets service to default configuration
        /// </summary>
        public void SetDefaultLanguage()
        {
            SetLanguage(_availableLanguages.First().Shortcut);
        }

        public abstract Language GetCurrentLanguage();

        public virtual void RefreshCultureInfo()
        {
            // Both thread cultures are reset to the process-wide default culture.
            Thread.CurrentThread.CurrentCulture = Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.DefaultThreadCurrentCulture;
        }

        protected abstract void UpdateCulture(System.Globalization.CultureInfo cultureInfo);

        protected Language GetLanguageByName(string name)
        {
            foreach (Language language in _availableLanguages)
            {
                if (language.Shortcut == name)
                {
                    return language;
                }
            }
            // An unknown name yields English rather than null.
            return _availableLanguages.First();
        }

        public string GetFullShortCut(string shortCut)
        {
            foreach (Language language in _availableLanguages)
            {
                // This is a case-sensitive substring test in list order, so "GB" resolves to
                // "en-GB" and "PL" resolves to "pl-PL".
                if (language.Shortcut.Contains(shortCut))
                {
                    return language.Shortcut;
                }
            }
            return null;
        }
    }
}
