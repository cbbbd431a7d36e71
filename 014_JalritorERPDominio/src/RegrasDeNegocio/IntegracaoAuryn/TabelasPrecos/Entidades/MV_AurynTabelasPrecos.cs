/*
 * Display row for the list: mapping code, price type description and Auryn table name.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos.Entidades
{
    public class MV_AurynTabelasPrecos
    {
        public int Cod { get; set; }
        public string TabelaPreco { get; set; }
        public string TabelaPrecoAuryn { get; set; }
    }
}
