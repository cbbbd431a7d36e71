/*
 * Builds a query of the approvers in one value range, joining approver rows to users to form a
 * display label, and then applies an ordering chosen by column name. The query is not run here; it
 * runs against this instance's context when the caller enumerates it.
 */
#region Usings

using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores.Entidades;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores
{
    public class ConsultarAprovadores
    {
        #region Atributos

        private DataBaseEntities _db;

        #endregion

        #region Construtores

        /// <summary>
        /// A passed context lets this query share it with other work; null or no argument creates a
        /// separate one.
        /// </summary>
        public ConsultarAprovadores(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        #endregion

        #region Métodos

        public IQueryable<MV_Aprovadores> CarregarDados(int codGruposAprovacoesFaixasValores, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Inner join, so an approver row with no matching user code is left out; the label
            // joins code and description, e.g. code 12 with description Compras gives "12 -
            // Compras".
            var query = from gafva in _db.TAB_GruposAprovacoesFaixasValoresAprovadores
                        join usu in _db.TAB_Usuarios on gafva.CodUsuariosAprovadores equals usu.Cod
                        where gafva.CodGruposAprovacoesFaixasValores == codGruposAprovacoesFaixasValores
                        select new MV_Aprovadores
                        {
                            Cod = gafva.Cod,
                            CodGruposAprovacoesFaixasValores = gafva.CodGruposAprovacoesFaixasValores,
                            CodUsuariosAprovadores = gafva.CodUsuariosAprovadores,
                            UsuarioAprovador = gafva.CodUsuariosAprovadores + " - " + usu.Descricao,
                            NivelUsuariosAprovadores = gafva.NivelUsuariosAprovadores,
                            Ativo = gafva.Ativo
                        };

            // Names must match exactly; an empty, null or unknown name falls to the default, which
            // ignores the direction and sorts by Cod descending.
            switch (ordem)
            {
                case "CodUsuariosAprovadores":
                    // Any direction other than Ascending, including the default, sorts descending.
                    query =
                        direcaoOrdem == SortDirection.Ascending
                            ? query.OrderBy(x => x.CodUsuariosAprovadores)
                            : query.OrderByDescending(x => x.CodUsuariosAprovadores);
                    break;

                case "NivelUsuariosAprovadores":
                    query =
                        direcaoOrdem == SortDirection.Ascending
                            ? query.OrderBy(x => x.NivelUsuariosAprovadores)
                            : query.OrderByDescending(x => x.NivelUsuariosAprovadores);
                    break;

                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }

        #endregion
    }
}
