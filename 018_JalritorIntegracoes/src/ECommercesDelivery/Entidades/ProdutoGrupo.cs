/*
 * Product group synced as a platform category. Categoria.Integrar chooses create, update or delete
 * from Excluir and from whether CodigoProdutoGrupoIntegracao is blank, and writes that code after
 * a create; the parent code becomes the catalog id in the URL.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoGrupo
    {
        #region Atributos
        public int Cod { get; set; }
        public string CodigoProdutoGrupoIntegracao { get; set; }
        public string Observacoes { get; set; }
        public string Descricao { get; set; }
        public bool Ativo { get; set; }
        public string Icone { get; set; }
        public int Ordem { get; set; }
        public bool Excluir { get; set; }
        public string CodigoProdutoGrupoPaiIntegracao { get; set; }
        #endregion
    }
}
