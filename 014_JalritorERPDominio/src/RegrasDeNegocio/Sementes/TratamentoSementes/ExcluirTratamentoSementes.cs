/*
 * Deletes one seed treatment by code. It always saves immediately, so it cannot join a caller's
 * larger unit of work on its own.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes
{
    public class ExcluirTratamentoSementes
    {
        private readonly DataBaseEntities _db;

        public ExcluirTratamentoSementes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            // An unknown code throws RegraDeNegocioException, and so does a failed exclusion
            // validation. Either way nothing is removed.
            TAB_TratamentosSementes tabTratamento = _db.TAB_TratamentosSementes.Find(cod);

            if (tabTratamento == null)
                throw new RegraDeNegocioException("Tratamento não foi encontrado para realizar a exclusão.");

            tabTratamento.Validar(TipoDeValidacao.Exclusao, _db);
            
            _db.TAB_TratamentosSementes.Remove(tabTratamento);
            _db.SaveChanges();
        }
    }
}
