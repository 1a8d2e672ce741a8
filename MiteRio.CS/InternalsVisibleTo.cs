// The parts' internal classes and fields are visible to the C# tests.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MiteRio.CS.Tests")]
