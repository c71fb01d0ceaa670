using System.Runtime.CompilerServices;

// The viewer's key maps, controllers and form are internal; the C# tests reach them.
[assembly: InternalsVisibleTo("Visor.Tests")]
