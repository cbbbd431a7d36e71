/*
 * Product group record, plus a wrapper that pairs it with an API key. The wrapper's constructor
 * creates the record, so Dados is non-null on a new instance.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoGrupoDeliveryDados
    {
        public int Cod { get; set; }

        /// <summary>
        /// Nullable, unlike Cod, so a group can have no integration code at all.
        /// </summary>
        public int? CodigoProdutoGrupoIntegracao { get; set; }

        public string Observacoes { get; set; }

        public string Descricao { get; set; }

        public bool Ativo { get; set; }

        public string Icone { get; set; }

        public string Rota { get; set; }

        /// <summary>
        /// Plain int that defaults to zero when not set.
        /// </summary>
        public int Ordem { get; set; }

        public bool Excluir { get; set; }
    }

    public class ProdutoGrupoDelivery
    {
        public ProdutoGrupoDelivery()
        {
            Dados = new ProdutoGrupoDeliveryDados();
        }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public ProdutoGrupoDeliveryDados Dados { get; set; }
    }
}
