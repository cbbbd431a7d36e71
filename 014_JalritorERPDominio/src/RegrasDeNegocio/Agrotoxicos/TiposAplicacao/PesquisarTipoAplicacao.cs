/*
 * Looks up one application type by primary key and returns the tracked database entity itself, not
 * a projection. Changes made to it are therefore saved by a later SaveChanges on the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class PesquisarTipoAplicacao
    {
        #region Propriedades

        private DataBaseEntities _db;

        #endregion Propriedades

        #region Construtores

        public PesquisarTipoAplicacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        #endregion Construtores

        /// <summary>
        /// Método que realiza a pesquisa de um tipo de aplicação
        /// <para>Retorna uma entidade agrotoxico_TAB_TiposAplicacaoAgrotoxicos</para>
        /// </summary>
        /// <param name="cod">Chave primária da tabela</param>
        public agrotoxico_TAB_TiposAplicacaoAgrotoxicos Pesquisar(int cod)
        {
            var tipoAplicacaoAgrotoxico = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.Find(cod);
            // A missing key throws a business error instead of returning null, so callers need no
            // null check.
            if (tipoAplicacaoAgrotoxico == null)
                throw new RegraDeNegocioException("Tipo de Aplicação Agrotóxico pesquisado não foi encontrado.");

            return tipoAplicacaoAgrotoxico;
        }
    }
}
