<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("CubeOffice.Tests")>
