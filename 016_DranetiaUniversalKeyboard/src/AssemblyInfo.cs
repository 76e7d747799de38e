using System.Runtime.CompilerServices;

// The keyboard manager is internal; its tests reach it.
[assembly: InternalsVisibleTo("Suite.Tests")]
