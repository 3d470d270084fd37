/*
 * An attribute that carries an array of extra strings alongside the standard description text; the
 * shorter constructors chain to the last one, leaving Data empty rather than unset when none are
 * given.
 */
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;

namespace GaltaLio.Utils
{
    [ExcludeFromCodeCoverage]
    public class DescriptionParametrizedAttribute : DescriptionAttribute
    {
        public string[] Data { get; }

        public DescriptionParametrizedAttribute()
            : this(string.Empty)
        {
        }

        public DescriptionParametrizedAttribute(string description) : this(description, new string[0])
        {
        }

        public DescriptionParametrizedAttribute(string description, params string[] data) : base(description)
        {
            Data = data;
        }
    }
}
