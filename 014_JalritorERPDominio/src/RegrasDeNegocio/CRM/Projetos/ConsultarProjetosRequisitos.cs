/*
 * Reads one project's requirements in two shapes from the same filtered table. CarregarDados gives
 * an unexecuted, sortable query of view rows for a grid. ConsultaRequisitosProjeto runs its query
 * immediately and returns entity objects with the same four fields. Both use the context held in
 * _db.
 */
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{

    public class ConsultarProjetosRequisitos
    {
        //construtor
        private DataBaseEntities _db;
        /// <summary>
        /// A context passed in is shared, so reads see its tracked state; otherwise a new one is
        /// created.
        /// </summary>
        public ConsultarProjetosRequisitos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProjetosRequisitos> CarregarDados(int codProjetos, string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            #region Query
            var consulta = _db.crm_TAB_ProjetosRequisitos.Where(req => req.CodProjetos == codProjetos)
                .Select(req => new MV_ProjetosRequisitos
                {
                    Cod = req.Cod,
                    Descricao = req.Descricao,
                    Prioridade = req.Prioridade,
                    Texto = req.Texto
                });
            #endregion

            #region Ordem
            // "Descricao" and "Prioridade" follow the direction, with anything other than
            // Ascending meaning descending; Texto cannot be sorted on.
            switch (ordem)
            {
                case "Descricao":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.Descricao) : consulta.OrderByDescending(x => x.Descricao);
                    break;
                case "Prioridade":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.Prioridade) : consulta.OrderByDescending(x => x.Prioridade);
                    break;
                // An empty or unknown name sorts ascending by Prioridade whatever the direction:
                // ordem "" with the default Descending still gives ascending priority.
                default:
                    consulta = consulta.OrderBy(x => x.Prioridade);
                    break;
            }
            #endregion

            return consulta;
        }

        public System.Collections.Generic.List<ProjetosRequisitos> ConsultaRequisitosProjeto(int codProjetos)
        {
            var consulta = _db.crm_TAB_ProjetosRequisitos.Where(req => req.CodProjetos == codProjetos)
                .Select(req => new ProjetosRequisitos
                {
                    Cod = req.Cod,
                    Descricao = req.Descricao,
                    Prioridade = req.Prioridade,
                    Texto = req.Texto
                });

            // ToList executes here, and a project with no requirements yields an empty list, not
            // null.
            return consulta.ToList();
        }
    }
}
