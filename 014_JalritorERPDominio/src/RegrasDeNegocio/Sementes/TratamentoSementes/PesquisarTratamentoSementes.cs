/*
 * Loads one seed treatment by code. When the treatment is missing it throws
 * RegraDeNegocioException rather than returning null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes
{
    public class PesquisarTratamentoSementes
    {
        private DataBaseEntities _db;

        public PesquisarTratamentoSementes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_TratamentosSementes Pesquisar(int cod)
        {
            // The code is passed through ConversorHelper.Int before the lookup.
            cod = ConversorHelper.Int(cod);

            // Find returns an entity already tracked by the shared context before querying the
            // database.
            TAB_TratamentosSementes tabTratamento = _db.TAB_TratamentosSementes.Find(cod);

            if (tabTratamento == null)
                throw new RegraDeNegocioException("Tratamento de sementes não encontrado.");

            return tabTratamento;
        }
    }
}
