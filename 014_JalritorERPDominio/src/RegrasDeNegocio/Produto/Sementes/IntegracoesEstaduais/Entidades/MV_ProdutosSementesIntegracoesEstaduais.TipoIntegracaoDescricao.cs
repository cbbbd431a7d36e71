/*
 * Extends the partial MV_ProdutosSementesIntegracoesEstaduais with a product reference and a
 * read-only text for its TipoIntegracaoEstadual value, produced by RetornaDescricaoDoEnumerado.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais.Entidades
{
    public partial class MV_ProdutosSementesIntegracoesEstaduais
    {
        internal TAB_Produtos TAB_Produtos { get; set; }

        public string TipoIntegracaoDescricao { get { return TipoIntegracaoEstadual.RetornaDescricaoDoEnumerado(true); } }

    }
}
