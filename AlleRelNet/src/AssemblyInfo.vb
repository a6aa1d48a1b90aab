' The test project (tests/AlleRelNet.Tests) reaches the logger's Friend modules and members.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("AlleRelNet.Tests")>
' The program's version as its releases number themselves: 1.0.<days since 2000>.<seconds since midnight / 2>.
<Assembly: System.Reflection.AssemblyVersion("1.0.*")>
