Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("CRISIS2012.Tests")>
