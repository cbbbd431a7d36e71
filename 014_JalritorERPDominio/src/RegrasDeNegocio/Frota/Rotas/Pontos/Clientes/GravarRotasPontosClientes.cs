/*
 * Inserts a new client link for a route point. It copies the point and client codes into a fresh
 * entity, validates it as an addition and adds it to the context. It saves unless the caller
 * defers saving. Business-rule failures are rethrown with the original as the inner exception.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes
{
    public class GravarRotasPontosClientes
    {
        private Repositorio.DataBaseEntities _db;
        public GravarRotasPontosClientes(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public frota_TAB_Rotas_PontosClientes Gravar(MV_RotasPontosClientes rotasPontosClientes, bool persisteEntidade = true)
        {
            try
            {
                // This always creates a new entity, and the input's Cod and Ordem are not copied,
                // so the method only adds and never updates.
                var entity = new frota_TAB_Rotas_PontosClientes();

                Util.TipoDeValidacao tipoDeValidacao = Util.TipoDeValidacao.ADICIONAR;

                entity.CodRotasPontos = rotasPontosClientes.CodRotasPontos;
                entity.CodClientes = rotasPontosClientes.CodClientes;

                entity.Validar(tipoDeValidacao, _db);

                _db.frota_TAB_Rotas_PontosClientes.Add(entity);

                // With false, the entity stays added but unsaved, so the caller can batch it with
                // other changes and save once.
                if (persisteEntidade)
                    _db.SaveChanges();

                return entity;

            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
