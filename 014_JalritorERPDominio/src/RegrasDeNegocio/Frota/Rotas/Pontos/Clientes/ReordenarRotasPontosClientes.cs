/*
 * Moves one client of a route point to the position held by another client. The clients in between
 * shift by one, so the relative order of the rest is kept. Only Ordem values change, and they are
 * saved unless the caller defers the save.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Clientes
{
    public class ReordenarRotasPontosClientes
    {
        private Repositorio.DataBaseEntities _db;
        public ReordenarRotasPontosClientes(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public void Reordenar(int codRotasPontosClientesOrigem, int codRotasPontosClientesDestino, int codRotasPontos, bool persisteEntidade = true)
        {
            try
            {
                // Both rows are looked up by key, but the shift below filters on the
                // codRotasPontos argument, so the caller must pass the point both rows belong to.
                var entStore = _db.frota_TAB_Rotas_PontosClientes.Find(codRotasPontosClientesOrigem);
                var entDest = _db.frota_TAB_Rotas_PontosClientes.Find(codRotasPontosClientesDestino);

                var origemOrdem = entStore.Ordem;
                var destinoOrdem = entDest.Ordem;

                // Same position: nothing to shift, and nothing is saved.
                if (origemOrdem == destinoOrdem)
                    return;

                // Moving toward the front: with origin 5 and destination 2, rows at 2, 3 and 4
                // become 3, 4 and 5, then the origin takes 2.
                if (origemOrdem > destinoOrdem)
                {
                    var entStTrocar = _db.frota_TAB_Rotas_PontosClientes.Where(x => x.CodRotasPontos == codRotasPontos
                                            && x.Ordem >= destinoOrdem
                                            && x.Ordem < origemOrdem)
                                                .ToList();
                    foreach (var entidade in entStTrocar)
                    {
                        entidade.Ordem += 1;
                        // Marks only Ordem as modified, so the update touches just that column.
                        _db.Entry(entidade).Property(x => x.Ordem).IsModified = true;
                    }
                }
                else
                {
                    // Moving toward the back: with origin 2 and destination 5, rows at 3, 4 and 5
                    // become 2, 3 and 4, then the origin takes 5.
                    var entStTrocar = _db.frota_TAB_Rotas_PontosClientes.Where(x => x.CodRotasPontos == codRotasPontos
                                            && x.Ordem > origemOrdem
                                            && x.Ordem <= destinoOrdem)
                                                .ToList();

                    foreach (var entidade in entStTrocar)
                    {
                        entidade.Ordem -= 1;
                        _db.Entry(entidade).Property(x => x.Ordem).IsModified = true;
                    }
                }
                // The origin is set last, because the range queries above exclude its old position
                // and must read it unchanged.
                entStore.Ordem = destinoOrdem;
                _db.Entry(entStore).Property(x => x.Ordem).IsModified = true;
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }
    }
}
