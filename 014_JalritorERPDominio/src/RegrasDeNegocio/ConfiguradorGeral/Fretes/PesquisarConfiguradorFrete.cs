/*
 * Loads one freight configuration by primary key through Find, which can return an entity the
 * context already tracks without a database round trip, and raises a business rule error when no
 * row has that key, so callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes
{
    public class PesquisarConfiguradorFrete
    {
        private DataBaseEntities _db;

        public PesquisarConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this._db = db;
            }
            else
            {
                this._db = new DataBaseEntities();
            }
        }

        public Repositorio.ModelERP.TAB_ConfiguradorFrete Pesquisar(int cod)
        {
            var configuradorFrete = _db.TAB_ConfiguradorFrete.Find(cod);

            if (configuradorFrete == null)
            {
                throw new RegraDeNegocioException("Configuração de frete não encontrada.");
            }

            return configuradorFrete;
        }
    }
}
