/*
 * Builds a deferred query that lists the points of one route, each with its city's description,
 * ordered by sequence. A left join keeps points whose city is missing or unset.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos
{
    public class ConsultarRotasPontos
    {
        //Necessário instanciar o Banco de Dados
        private DataBaseEntities _db;

        //Captura o Banco ou cria um novo
        public ConsultarRotasPontos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        //Query de carregamento
        public IQueryable<MV_RotasPontos> CarregarDados (int codRotas)
        {
            // SelectMany over DefaultIfEmpty acts as a left outer join, so c is null when no city
            // matches. That case yields an empty description, a null city code becomes 0, and a
            // null Sequencia becomes 0, which sorts those points first.
            IQueryable<MV_RotasPontos> lista = _db.frota_TAB_Rotas_Pontos
                .SelectMany(rp => _db.TAB_Cidades
                .Where(x => x.Cod == rp.CodCidades).DefaultIfEmpty(),
                (rp, c) => new
                {
                    rp = rp,
                    c = c
                }
                )
                .Where(x => x.rp.CodRotas == codRotas)
                .Select(x => new MV_RotasPontos
                {
                    Cod = x.rp.Cod,
                    CodRotas = x.rp.CodRotas,
                    CodCidades = x.rp.CodCidades ?? 0,
                    DescricaoCidades = x.c != null ? x.c.Descricao : string.Empty,
                    Sequencia = x.rp.Sequencia ?? 0
                })
                .OrderBy(x => x.Sequencia);

            // Nothing runs yet: the query executes against _db when enumerated, so the context
            // must still be alive then.
            return lista;
        }

    }
}
