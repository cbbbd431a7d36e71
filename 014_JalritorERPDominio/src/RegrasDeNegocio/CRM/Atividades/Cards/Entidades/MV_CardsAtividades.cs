/*
 * Holds one activity as shown on a card. Only CodContas has a public setter; the others can be set
 * only inside this assembly, as ConsultarCardsAtividades does.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Entidades
{
    public class MV_CardsAtividades
    {
        public int CodContas { get; set; }
        public int CodAtividades { get; internal set; }
        public string CorTipoAtividade { get; internal set; }
        public string DescricaoTipoAtividade { get; internal set; }
        public string CorPrioridade { get; internal set; }
        public string Titulo { get; internal set; }
        public string Solicitante { get; internal set; }
        public string Responsavel { get; internal set; }
        public DateTime? Data { get; internal set; }
        public bool? Finalizada { get; internal set; }
        public int? Tempo { get; internal set; }
        public string Status { get; internal set; }
        public int CodAtividadesTipos { get; internal set; }
        /// <summary>
        /// In the counting query the four product codes, like CodContas, are 0 when the activity
        /// has no value at that level, so they compare directly with MV_Filtros.
        /// </summary>
        public int CodProdutos { get; internal set; }
        public int CodProdutosItem { get; internal set; }
        public int CodProdutosSubItem { get; internal set; }
        public int CodProdutosItemQuartoNivel { get; internal set; }
        public int OrigemInformacao { get; internal set; }
    }
}
