using System;

namespace GaltaLio.Utils.Attributes
{
    /// <summary>
    /// Marks an enum member as a delayed type; read by Functions.GetAttributeDelayed.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field)]
    public class DelayedAttribute : Attribute
    {
    }
}
