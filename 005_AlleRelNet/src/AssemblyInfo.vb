' The test project (tests/AlleRelNet.Tests) reaches the logger's Friend modules and members.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("AlleRelNet.Tests")>
