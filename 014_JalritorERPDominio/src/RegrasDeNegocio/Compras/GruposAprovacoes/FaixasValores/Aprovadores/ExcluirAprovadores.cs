/*
 * Deletes one approver record: it looks the record up by key, raises a business-rule exception if
 * it is absent, runs the entity's deletion validation, and then marks it as removed in the
 * context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores
{
    /// <summary>
    /// Excluir dados do aprovador
    /// </summary>
    public class ExcluirAprovadores
    {
        private DataBaseEntities _db;

        #region .: Construtor :.

        /// <summary>
        /// A context supplied by the caller lets this deletion share that caller's unit of work;
        /// otherwise a private context is created.
        /// </summary>
        public ExcluirAprovadores(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion

        #region .: Métodos :.

        /// <summary>
        /// Exclui o aprovador
        /// </summary>
        /// <param name="cod">Código do aprovador</param>
        /// <param name="persisteEntidade">Paramêtro se o mesmo deve persistir</param>
        public void Excluir(int cod, bool persisteEntidade = false)
        {
            var aprovador = _db.TAB_GruposAprovacoesFaixasValoresAprovadores.Find(cod);

            if (aprovador == null)
                throw new RegraDeNegocioException("Aprovador não encontrado para ser excluído.");
            else
                aprovador.Validar(TipoDeValidacao.Exclusao, _db);


            // Remove only marks the row as deleted; when persisteEntidade is false nothing reaches
            // the database until SaveChanges is called on this same context.
            _db.TAB_GruposAprovacoesFaixasValoresAprovadores.Remove(aprovador);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        #endregion
    }
}
