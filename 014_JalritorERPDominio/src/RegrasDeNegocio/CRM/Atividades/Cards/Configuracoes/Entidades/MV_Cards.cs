/*
 * Carries one card configuration. GravarConfiguracoes copies every field except Cod onto the
 * record, while the listing fills only Cod and Descricao.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes.Entidades
{
    public class MV_Cards
    {

        public int Cod { get; set; }
        public int CodAtividadesTipos { get; set; }
        public string Descricao { get; set; }
        public bool ListarAtividadesSomenteClienteSelecionado { get; set; }
        public bool ListarAtividadesSomenteItemSelecionado { get; set; }
        public int OrigemInformacao { get; set; }


    }
}
