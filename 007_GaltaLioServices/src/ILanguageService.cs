/*
 * Gets, sets and lists Language values addressed by short code. It also offers a default setter, a
 * culture info refresh, and a lookup of the full form of a short code.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Localization;

namespace GaltaLio.Services
{
    public interface ILanguageService
    {
        Language GetCurrentLanguage();

        void SetLanguage(string shortCut);

        void SetDefaultLanguage();

        ICollection<Language> GetAvailableLanguages();
        
        Language GetLanguage(string shortCut);

        void RefreshCultureInfo();

        string GetFullShortCut(string shortCut);
    }
}
