// The tests reach the SNAP framing, which the part keeps internal.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Core.Tests")]
