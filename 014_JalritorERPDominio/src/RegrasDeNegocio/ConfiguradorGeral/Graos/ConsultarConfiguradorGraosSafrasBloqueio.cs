/*
 * Lists the harvest-block settings as a deferred query, with each row joined to its company's
 * description. The join is a left join, so a setting with no CodEmpresas or no matching company
 * still appears, with Empresa set to null. The caller names the sort column and direction. Sorting
 * happens in the same query, so the database applies it when the result is enumerated.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos
{
    public class ConsultarConfiguradorGraosSafrasBloqueio
    {
        DataBaseEntities db;
        public ConsultarConfiguradorGraosSafrasBloqueio(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ConfiguradorGraosSafrasBloqueio> CarregarDados(string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            var configurador = from cf in db.TAB_ConfiguradorGraosSafrasBloqueio
                               from emp in db.TAB_Empresas.Where(x => cf.CodEmpresas == x.Cod).DefaultIfEmpty()
                               select new MV_ConfiguradorGraosSafrasBloqueio
                               {
                                   Cod = cf.Cod,
                                   CodEmpresas = cf.CodEmpresas,
                                   Empresa = emp.Descricao,
                                   Safra = cf.Safra
                               };

            // Only "Cod", "Safra" and "Empresa" are recognised, and matching is case-sensitive.
            // For example, ordem "Safra" with Ascending sorts by harvest from lowest to highest.
            switch (ordem)
            {
                case "Cod":
                    configurador = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? configurador.OrderBy(x => x.Cod) : configurador.OrderByDescending(x => x.Cod);
                    break;
                case "Safra":
                    configurador = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? configurador.OrderBy(x => x.Safra) : configurador.OrderByDescending(x => x.Safra);
                    break;
                case "Empresa":
                    configurador = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? configurador.OrderBy(x => x.Empresa) : configurador.OrderByDescending(x => x.Empresa);
                    break;
                default:
                    // Any other ordem gives Cod descending whatever direction was asked for.
                    configurador = configurador.OrderByDescending(x => x.Cod);
                    break;
            }
            return configurador;
        }
    }
}
