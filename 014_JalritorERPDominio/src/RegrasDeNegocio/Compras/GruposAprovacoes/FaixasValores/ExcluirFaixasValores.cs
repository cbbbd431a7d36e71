/*
 * Deletes one value-range record: it finds the record by key, raises a business-rule exception if
 * it is absent, runs the entity's deletion validation, and marks it as removed in the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores
{
    /// <summary>
    /// Excluir dados da faixa de valores
    /// </summary>
    public class ExcluirFaixasValores
    {
        private DataBaseEntities _db;

        #region .: Construtor :.

        /// <summary>
        /// A context supplied by the caller lets this deletion share a unit of work with other
        /// operations; otherwise a private context is created.
        /// </summary>
        public ExcluirFaixasValores(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion

        #region .: Métodos :.

        /// <summary>
        /// Exclui a faixa de valores
        /// </summary>
        /// <param name="cod">Código da faixa</param>
        /// <param name="persisteEntidade">Paramêtro se o mesmo deve persistir</param>
        public void Excluir(int cod, bool persisteEntidade = false)
        {
            var faixaValores = _db.TAB_GruposAprovacoesFaixasValores.Find(cod);

            if (faixaValores == null)
                throw new RegraDeNegocioException("Faixa de valores não encontrado para ser excluído.");
            else
                faixaValores.Validar(TipoDeValidacao.Exclusao, _db);


            // With persisteEntidade false the removal stays pending until SaveChanges is called on
            // this same context.
            _db.TAB_GruposAprovacoesFaixasValores.Remove(faixaValores);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        #endregion
    }
}
