Imports System.Reflection

' The main program's version information, which the application layer reads from the executable
' (product name, version and copyright in the title, the About box and the error log's file name).
<Assembly: AssemblyTitle("ARKSP")>
<Assembly: AssemblyProduct("ARKSP")>
<Assembly: AssemblyCopyright("Copyright © 2004-2012 Pelvera Corporation. All rights reserved.")>
<Assembly: AssemblyVersion("4.1.0.0")>
<Assembly: AssemblyFileVersion("4.1.0.0")>
