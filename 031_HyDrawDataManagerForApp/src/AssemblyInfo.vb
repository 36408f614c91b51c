' The tests reach the search rules and row mappings that need no data library.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>
