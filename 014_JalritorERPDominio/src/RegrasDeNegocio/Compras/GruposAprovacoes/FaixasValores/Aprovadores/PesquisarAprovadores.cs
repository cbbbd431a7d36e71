/*
 * Loads one approver record by primary key through the context's Find and turns a missing record
 * into a business-rule exception, so callers such as GravarAprovadores never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores
{
    /// <summary>
    /// Manutenção dos dados da classe ainda não previstos nas regras de negócio
    /// </summary>
    public class PesquisarAprovadores
    {
        private DataBaseEntities _db;

        #region .: Construtor :.

        public PesquisarAprovadores(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        #endregion

        #region .: Métodos :.

        public TAB_GruposAprovacoesFaixasValoresAprovadores Pesquisar(int cod)
        {
            // Find returns an entity this context already tracks when there is one; otherwise it
            // queries the database.
            var aprovador = _db.TAB_GruposAprovacoesFaixasValoresAprovadores.Find(cod);
            if (aprovador == null)
                throw new RegraDeNegocioException("Aprovador não encontrado!");

            return aprovador;
        }

        #endregion
    }
}
