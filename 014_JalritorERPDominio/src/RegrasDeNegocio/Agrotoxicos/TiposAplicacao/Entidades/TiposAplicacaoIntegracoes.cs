/*
 * Holds one integration of an application type as it moves between queries and
 * GravarTiposAplicacaoIntegracoes, which copies these fields into a database row.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades
{
    public class TiposAplicacaoIntegracoes
    {
        /// <summary>
        /// This lets GravarTipoAplicacao link a child to a parent row that has not been saved yet.
        /// </summary>
        internal agrotoxico_TAB_TiposAplicacaoAgrotoxicos agrotoxico_TAB_TiposAplicacaoAgrotoxicos { get; set; }
        public int Cod { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }
        public Enumerados.TipoIntegracao TipoIntegracao { get; set; }
        /// <summary>
        /// Computed on every read from TipoIntegracao; it is not stored.
        /// </summary>
        public string TipoIntegracaoDescricao => EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracao, true);
        public int CodigoIntegracao { get; set; }
        public string Descricao { get; set; }
    }
}
