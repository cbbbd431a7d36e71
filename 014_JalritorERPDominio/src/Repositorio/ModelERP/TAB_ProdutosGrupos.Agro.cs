// Members of TAB_ProdutosGrupos that the seed packaging rule (RegrasDeNegocio/Sementes/Embalagens)
// reads; the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrupos
    {
        public bool BloquearVendasQuantidadesDiferentesEmbalagem { get; set; }
        public bool UtilizaControleDeEmbalagens { get; set; }
        /// <summary>Kind of the group's products; 2 marks seeds sold by package (3 is left out of the Ralsarex royalty queries).</summary>
        public byte? Classificacao { get; set; }
    }
}
