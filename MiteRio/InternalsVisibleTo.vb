' The parts' modules (Module without Public) are Friend: the test projects see them.
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("MiteRio.Tests")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("MiteRio.CS.Tests")>
