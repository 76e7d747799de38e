' clsMyConnection serves solleVan too, which calls its Friend members.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("solleVan")>
