' The Visual Basic tests reach the program's own Friend members (the default form instance).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GaltaLio.Tests")>

' The program's version strings, as About, the title bar and the files it writes show them
' (1.0.7.1000 is the build the start falls back to).
<Assembly: System.Reflection.AssemblyTitle("GaltaLio")>
<Assembly: System.Reflection.AssemblyProduct("DALDAREL GaltaLio")>
<Assembly: System.Reflection.AssemblyCompany("DALDAREL")>
<Assembly: System.Reflection.AssemblyCopyright("Copyright © DALDAREL")>
<Assembly: System.Reflection.AssemblyVersion("1.0.7.1000")>
<Assembly: System.Reflection.AssemblyFileVersion("1.0.7.1000")>
