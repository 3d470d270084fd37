' The Visual Basic tests reach the program's own Friend members (the default form instance).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GaltaLio.Tests")>
