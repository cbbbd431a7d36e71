/*
 * Deletes one client link from a route point by primary key, running the entity's own delete
 * validation first and saving immediately.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes
{
    public class ExcluirRotasPontosClientes
    {
        private Repositorio.DataBaseEntities _db;
        public ExcluirRotasPontosClientes(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
            {
                _db = new Repositorio.DataBaseEntities();
            }
        }

        public void Excluir(int cod)
        {
            var entity = _db.frota_TAB_Rotas_PontosClientes.Find(cod);
            // An unknown key raises a business-rule exception instead of silently doing nothing.
            if (entity == null)
                throw new RegraDeNegocioException("Cliente do ponto da rota não encontrado.");
            // Validation runs before Remove, so a rejection throws with the context untouched.
            entity.Validar(Util.TipoDeValidacao.EXCLUIR, _db);
            _db.frota_TAB_Rotas_PontosClientes.Remove(entity);
            // On a shared context this also saves any other pending changes the caller queued.
            _db.SaveChanges();
        }
    }
}
