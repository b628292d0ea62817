' The test project reaches the screens' controls and the program's globals (Friend) as the program does.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("TaggingApp.Tests")>
