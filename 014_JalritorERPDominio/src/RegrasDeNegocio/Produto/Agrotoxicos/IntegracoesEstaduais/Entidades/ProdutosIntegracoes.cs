/*
 * Carries one state integration entry of an agrochemical product between database rows and
 * screens, and gives a readable label for its integration type.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais.Entidades
{
    public class ProdutosIntegracoes
    {
        /// <summary>
        /// When set, GravarProdutosIntegracoes links the row through this navigation instead of
        /// CodProdutos.
        /// </summary>
        internal TAB_Produtos TAB_Produtos { get; set; }

        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public int CodigoIntegracao { get; set; }
        public string DescricaoIntegracao { get; set; }
        public int? CodigoVolumeEmbalagem { get; set; }
        public string DescricaoVolumeEmbalagem { get; set; }


        /// <summary>
        /// Computed on each read from TipoIntegracao; nothing is stored.
        /// </summary>
        public string TipoIntegracaoDescricao { get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracao, true); } }
    }
}
