/*
 * Input for saving a mapping: Cod above zero updates that row, otherwise a new one is inserted.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos.Entidades
{
    public class AurynTabelasPrecos
    {
        public int Cod { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public string TabelaPrecoAuryn { get; set; }
    }
}
