/*
 * Builds a query over the matrix table for one activity group, ordered by code and projected into
 * MV_Matriz, using the context given to the constructor or a new one.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz
{
    public class ConsultarMatriz
    {
        private DataBaseEntities _db;

        public ConsultarMatriz(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_Matriz> CarregarDados(int codAtividadesGrupos)
        {
            var entidades = _db.crm_TAB_AtividadesGruposMatriz
                .Where(matriz => matriz.CodAtividadesGrupos == codAtividadesGrupos)
                .OrderBy(matriz => matriz.Cod)
                .Select(matriz => new MV_Matriz {
                    Cod = matriz.Cod,
                    CodAtividadesGrupos = matriz.CodAtividadesGrupos,
                    Descricao = matriz.Descricao
                });

            // Returned before execution, so callers can add filters or paging that go into the
            // same SQL; an unknown group yields an empty sequence.
            return entidades;
        }
    }
}
