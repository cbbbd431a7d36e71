/*
 * Sets which products a stock adjustment from a volume count covers: same group, same group and
 * category, all products, only the counted ones, or the same brand.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoAcertoEstoqueContagemVolumes
    {
        [Description("Somente os produtos do mesmo grupo")]
        ProdutosMesmoGrupo = 0,
        [Description("Somente os produtos do mesmo grupo/categoria")]
        ProdutosMesmoGrupoCategoria = 1,
        [Description("Todos os produtos")]
        TodosProdutos = 2,
        [Description("Somente os produtos que foram contados")]
        ProdutosContados = 3,
        /// <summary>
        /// NaoInformado sits at 4, between the scopes, so the same-brand scope is 5. The default 0
        /// means same group, not "not informed".
        /// </summary>
        [Description("Em Branco/Não Informado")]
        NaoInformado = 4,
        [Description("Somente os produtos da mesma marca")]
        ProdutosMesmaMarca = 5,

    }
}
