// Lets the tests reach the per-bank boleto generators, which EmissaoBoleto calls from inside the assembly.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Jalritor.Boleto.Tests")]
