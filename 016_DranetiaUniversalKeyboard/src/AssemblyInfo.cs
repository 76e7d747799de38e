using System.Runtime.CompilerServices;

// The keyboard manager is internal; its tests and the example that plays its caller reach it.
[assembly: InternalsVisibleTo("Suite.Tests")]
[assembly: InternalsVisibleTo("Examples")]
