// Lets the part's tests reach its internal classes.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Jalritor.NFS_e.Tests")]
