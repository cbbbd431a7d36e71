// Member of agrotoxico_TAB_ReceitaAgronomicaArquivos that GravarReceitaAgronomicaArquivos
// (RegrasDeNegocio/ReceitaAgronomica) writes: the file's content; the map leaves the column to EF's
// conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_ReceitaAgronomicaArquivos
    {
        public byte[] Arquivo { get; set; }
    }
}
