/*
 * Deletes one goal-repository grouping by key. It loads the row, fails with a business-rule error
 * when the row is missing, runs business-rule validation, then removes the row and saves. Only
 * RegraDeNegocioException is caught; it is rethrown as a new instance that keeps the original as
 * its inner exception, and other exceptions propagate unchanged.
 */
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos
{
    public class ExcluirRepositorioMetasAgrupamentos
    {
        private DataBaseEntities _db;

        public ExcluirRepositorioMetasAgrupamentos(DataBaseEntities db = null)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        public void Excluir(int Cod)
        {
            try
            {
                TAB_IndicadoresNewRepositorioMetasAgrupamentos repositorioMetasAgrupamentos = _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos.Find(Cod);
                if (repositorioMetasAgrupamentos == null)
                    throw new RegraDeNegocioException("O repositório de metas selecionado não foi encontrado.");
                // Validation runs before Remove, so a validation failure leaves nothing removed or
                // saved.
                repositorioMetasAgrupamentos.Validar(TipoDeValidacao.ApenasRegrasDeNegocio, _db);
                _db.TAB_IndicadoresNewRepositorioMetasAgrupamentos.Remove(repositorioMetasAgrupamentos);
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // The new exception keeps the same message and wraps the original, preserving its
                // stack trace as the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
