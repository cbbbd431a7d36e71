/*
 * Filter settings for counting card activities. A positive CodAtividadesTipos restricts by type,
 * and the two flags add equality on the account code or all four product codes.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Entidades
{
    public class MV_Filtros
    {
        public int CodContas { get; set; }
        public int Quantidade { get; set; }
        public int CodAtividadesTipos { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosItem { get; set; }
        public int CodProdutosSubItem { get; set; }
        public int CodProdutosItemQuartoNivel { get; set; }
        public bool ListarAtividadesSomenteClienteSelecionado { get; set; }
        public bool ListarAtividadesSomenteItemSelecionado { get; set; }
        public int OrigemInformacao { get; set; }
    }
}
