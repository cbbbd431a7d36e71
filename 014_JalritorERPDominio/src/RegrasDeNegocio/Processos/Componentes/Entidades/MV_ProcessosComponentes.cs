/*
 * Input model that GravarProcessosComponentes copies onto a TAB_ProcessosComponentes row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Processos.Componentes.Entidades
{
    public class MV_ProcessosComponentes
    {
        public int Cod { get; set; }
        public int? CodMaquinas { get; set; }
        public int? CodProcessos { get; set; }
        public int? CodProdutosComponentes { get; set; }
        public int? Seq { get; set; }
        public long? TempoOperacao { get; set; }
        public long? TempoPreparo { get; set; }
        public long? TempoSetup { get; set; }
        public string Ferramenta { get; set; }
        public string Observacoes { get; set; }
        /// <summary>
        /// When true, Gravar loads the existing row whose key is Cod and updates it; when false, it
        /// inserts a new row.
        /// </summary>
        public bool Editar { get; set; }
    }
}
