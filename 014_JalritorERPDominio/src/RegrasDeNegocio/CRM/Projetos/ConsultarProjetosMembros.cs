/*
 * Builds read queries over one project's member rows, filtered by project code. CarregarDados
 * returns an unexecuted, sortable query of grid rows that carry the member's contact description.
 * ConsultaMembrosProjeto runs its query at once and returns entity objects that carry the
 * responsible user code instead. Both read through the context held in _db.
 */
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{

    public class ConsultarProjetosMembros
    {
        //construtor
        private DataBaseEntities _db;
        /// <summary>
        /// A context passed in is reused, so the queries see whatever it already tracks; with none
        /// given, the instance creates and holds its own.
        /// </summary>
        public ConsultarProjetosMembros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The query is not executed here, so callers can page or filter it further before
        /// enumerating.
        /// </summary>
        public IQueryable<MV_ProjetosMembros> CarregarDados(int codProjetos, string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            #region Query
            var consulta = _db.crm_TAB_ProjetosMembros.Where(mem => mem.CodProjetos == codProjetos)
                .Select(mem => new MV_ProjetosMembros
                {
                    Cod = mem.Cod,
                    Membro = mem.TAB_Contatos.Descricao,
                    Funcao = mem.Funcao,
                    PercentualComissao = mem.PercentualComissao
                });
            #endregion

            #region Ordem
            // Only these three exact, case-sensitive column names change the order, and any
            // direction other than Ascending sorts descending.
            switch (ordem)
            {
                case "Membro":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.Membro) : consulta.OrderByDescending(x => x.Membro);
                    break;
                case "Funcao":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.Funcao) : consulta.OrderByDescending(x => x.Funcao);
                    break;
                case "PercentualComissao":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.PercentualComissao) : consulta.OrderByDescending(x => x.PercentualComissao);
                    break;
                // An empty or unknown name sorts ascending by member name whatever the direction:
                // ordem "" with the default Descending still lists A to Z.
                default:
                    consulta = consulta.OrderBy(x => x.Membro);
                    break;
            }
            #endregion

            return consulta;
        }

        public System.Collections.Generic.List<ProjetosMembros> ConsultaMembrosProjeto(int codProjetos)
        {
            var consulta = _db.crm_TAB_ProjetosMembros.Where(mem => mem.CodProjetos == codProjetos)
                .Select(mem => new ProjetosMembros
                {
                    Cod = mem.Cod,
                    CodUsuariosResponsavel = mem.CodUsuariosResponsavel,
                    Funcao = mem.Funcao,
                    PercentualComissao = mem.PercentualComissao
                });

            // ToList executes the query here, and a project with no members yields an empty list.
            return consulta.ToList();
        }
    }
}
