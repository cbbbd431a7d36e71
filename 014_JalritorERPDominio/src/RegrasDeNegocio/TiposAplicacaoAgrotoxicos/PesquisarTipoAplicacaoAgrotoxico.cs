/*
 * Looks up one agrochemical application type by its key and throws a business-rule exception when
 * no row matches, so callers never get null back.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.TiposAplicacaoAgrotoxicos
{
    public class PesquisarTipoAplicacaoAgrotoxico
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Uses the caller's context when given, so the lookup can share its unit of work.
        /// Otherwise it creates a new one.
        /// </summary>
        public PesquisarTipoAplicacaoAgrotoxico(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_TiposAplicacaoAgrotoxicos Pesquisar(int cod)
        {
            var TiposAplicacaoAgrotoxico = _db.TAB_TiposAplicacaoAgrotoxicos.Find(cod);

            // A code with no matching row ends in RegraDeNegocioException, which carries the
            // message shown to the user.
            if (TiposAplicacaoAgrotoxico == null)
                throw new RegraDeNegocioException("Tipo de Aplicação Agrotóxico pesquisado não foi encontrado.");

            return TiposAplicacaoAgrotoxico;
        }
    }
}
