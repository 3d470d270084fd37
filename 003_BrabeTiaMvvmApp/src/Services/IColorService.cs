/*
 * Looks up colours by resource name or attribute id, returning an id, a Color or a colour string.
 */
using System.Drawing;

namespace BrabeTia.MvvmApp.Services
{
    public interface IColorService
    {
        int GetColorId(string colorName);
        int GetColorId(int attributeId);

        Color GetColor(string resourceName);
        string GetColorString(string resourceName);
        string GetColorString(int attributeId);
    }
}
