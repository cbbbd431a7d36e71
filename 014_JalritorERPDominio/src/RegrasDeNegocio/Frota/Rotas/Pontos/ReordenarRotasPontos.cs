/*
 * Moves one point of a route into another point's sequence slot and shifts every point between
 * them by one to close the gap. Both points are found by key, and the rows in between are loaded
 * and edited in the shared context. All changes are saved in one SaveChanges call unless the
 * caller defers persistence.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos
{
    public class ReordenarRotasPontos
    {
        //Necessário instanciar o Banco de Dados
        private DataBaseEntities _db;

        //Captura o Banco ou cria um novo
        public ReordenarRotasPontos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        //Reordenando as sequências das Rotas
        public void Reordenar(int codRotasPontosOrigem, int codRotasPontosDestino, int codRotas, bool persisteEntidade = true)
        {
            try
            {
                List<frota_TAB_Rotas_Pontos> listaReorder = null;
                frota_TAB_Rotas_Pontos rotasPontosOrigem = _db.frota_TAB_Rotas_Pontos.Find(codRotasPontosOrigem);
                frota_TAB_Rotas_Pontos rotasPontosDestino = _db.frota_TAB_Rotas_Pontos.Find(codRotasPontosDestino);
                // A null sequence is treated as 0 for the comparison and the range bounds.
                var origemSequencia = rotasPontosOrigem.Sequencia ?? 0;
                var destinoSequencia = rotasPontosDestino.Sequencia ?? 0;

                //Ponto da rota não mudou de posição, não existe reordenação
                if (origemSequencia == destinoSequencia)
                    return;

                //Recalculando a sequência anterior e a posterior da nova posição da Rota
                if (origemSequencia > destinoSequencia)
                {
                    // Moving up, for example from 5 to 2: rows with sequence 2, 3 and 4 become 3,
                    // 4 and 5. The strict < bound leaves the moved row itself out of the shift.
                    listaReorder = _db.frota_TAB_Rotas_Pontos.Where(x => x.CodRotas == codRotas && (x.Sequencia >= destinoSequencia && x.Sequencia < origemSequencia)).ToList();

                    foreach (var item in listaReorder)
                    {
                        item.Sequencia = item.Sequencia + 1;
                        // Flags only Sequencia as changed so SaveChanges writes it.
                        _db.Entry(item).Property(x => x.Sequencia).IsModified = true;
                    }
                }
                else
                {
                    // Moving down, for example from 2 to 5: rows with sequence 3, 4 and 5 become
                    // 2, 3 and 4, and the moved row becomes 5.
                    listaReorder = _db.frota_TAB_Rotas_Pontos.Where(x => x.CodRotas == codRotas && (x.Sequencia > origemSequencia && x.Sequencia <= destinoSequencia)).ToList();

                    foreach (var item in listaReorder)
                    {
                        item.Sequencia = item.Sequencia - 1;
                        _db.Entry(item).Property(x => x.Sequencia).IsModified = true;
                    }
                }


                //Atualizando a ordem do registro movido
                rotasPontosOrigem.Sequencia = destinoSequencia;
                // Takes the freed slot last, after the others have shifted.
                _db.Entry(rotasPontosOrigem).Property(x => x.Sequencia).IsModified = true;
             
                //Persistindo o registro
                if (persisteEntidade)
                    _db.SaveChanges();

            }
            catch (RegraDeNegocioException ex)
            {
                // Only the message is carried over; the caught exception is not attached as the
                // inner exception.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

    }
}
