/*
 * Builds the freight configuration listing: each configuration row is left-joined to its company,
 * projected into MV_ConfiguradorFrete and sorted by a column name such as a grid sort would
 * supply. The result is an unexecuted query, so filtering or paging added by the caller still runs
 * in the database, and the DataBaseEntities context must stay alive until it is enumerated.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes
{
    public class ConsultarConfiguradorFrete
    {
        private DataBaseEntities _db;

        public ConsultarConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this._db = db;
            }
            else
            {
                this._db = new DataBaseEntities();
            }
        }

        public IQueryable<MV_ConfiguradorFrete> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var lista = from conf in _db.TAB_ConfiguradorFrete
                        from emp in _db.TAB_Empresas.Where(x => x.Cod == conf.CodEmpresas).DefaultIfEmpty()
                        select new MV_ConfiguradorFrete()
                        {
                            Cod = conf.Cod,
                            IntervaloInicialValor = conf.IntervaloInicialValor,
                            IntervaloFinalValor = conf.IntervaloFinalValor,
                            ValorFrete = conf.ValorFrete,
                            CodEmpresas = conf.CodEmpresas ?? 0,
                            Empresa = emp.Descricao,
                        };

            // Names are matched case-sensitively against the view model properties; any other
            // value, including the empty default, sorts by Cod descending whatever direction is
            // passed.
            switch (ordem)
            {
                case "Cod":
                    // Only Ascending sorts upward; any other direction sorts descending.
                    lista = direcaoOrdem == SortDirection.Ascending ? lista.OrderBy(x => x.Cod) : lista.OrderByDescending(x => x.Cod);
                    break;
                case "ValorFrete":
                    lista = direcaoOrdem == SortDirection.Ascending ? lista.OrderBy(x => x.ValorFrete) : lista.OrderByDescending(x => x.ValorFrete);
                    break;
                case "IntervaloInicialValor":
                    lista = direcaoOrdem == SortDirection.Ascending ? lista.OrderBy(x => x.IntervaloInicialValor) : lista.OrderByDescending(x => x.IntervaloInicialValor);
                    break;
                case "IntervaloFinalValor":
                    lista = direcaoOrdem == SortDirection.Ascending ? lista.OrderBy(x => x.IntervaloFinalValor) : lista.OrderByDescending(x => x.IntervaloFinalValor);
                    break;
                case "Empresa":
                    lista = direcaoOrdem == SortDirection.Ascending ? lista.OrderBy(x => x.Empresa) : lista.OrderByDescending(x => x.Empresa);
                    break;
                default:
                    lista = lista.OrderByDescending(x => x.Cod);
                    break;
            }

            return lista;
        }
    }
}
