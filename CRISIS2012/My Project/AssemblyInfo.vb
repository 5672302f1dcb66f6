Imports System.Reflection
Imports System.Runtime.CompilerServices

' My.Application.Info reads these: the product name and version in the result headers, the welcome box and About.
<Assembly: AssemblyProduct("CRISIS2012")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: InternalsVisibleTo("CRISIS2012.Tests")>
