/*
 * Deletes one Auryn price-table mapping by primary key and commits immediately. A missing row
 * raises RegraDeNegocioException before anything else happens.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.TabelasPrecos
{
    public class ExcluirTabelasPrecos
    {
        private DataBaseEntities _db;

        public ExcluirTabelasPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public void Excluir(int cod)
        {
            var aurynTabelasPrecos = _db.TAB_AurynTabelasPrecos.Find(cod);
            if (aurynTabelasPrecos == null)
                throw new RegraDeNegocioException("Configuração não foi encontrada para realizar a exclusão.");

            // Validation with TipoDeValidacao.Excluir runs before Remove; if it throws, nothing is
            // removed or saved.
            aurynTabelasPrecos.Validar(Util.TipoDeValidacao.Excluir, _db);

            _db.TAB_AurynTabelasPrecos.Remove(aurynTabelasPrecos);

            _db.SaveChanges();
        }
    }
}
