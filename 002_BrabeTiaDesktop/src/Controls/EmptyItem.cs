/*
 * Declares a Control subclass that adds no members or behavior of its own.
 */
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class EmptyItem : Control
    {
    }
}
