/*
 * Builds a deferred query of grain moisture meters as view models. Each row is marked Edit = true,
 * and the query is sorted by a column chosen by name. Execution is left to the caller.
 */
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.MedidorUmidade
{
    public class ConsultarGraosMedidorUmidade
    {
        DataBaseEntities _db;

        public ConsultarGraosMedidorUmidade(DataBaseEntities db = null)
        {
            //Caso o PDV envie o database preenchido utiliza o parametro
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_GraosMedidorUmidade> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            IQueryable<MV_GraosMedidorUmidade> _medidorUmidade = from medidorUmidade in _db.TAB_GraosMedidorUmidade
                                                           select new MV_GraosMedidorUmidade
                                                         {
                                                             // Every row is returned as editable, which
                                                             // GravarGraosMedidorUmidade treats as an update of
                                                             // an existing record.
                                                             Edit = true,
                                                             Cod = medidorUmidade.Cod,
                                                             Descricao = medidorUmidade.Descricao
                                                         };
            // Column names match case-sensitively. Any other value, including the empty default or
            // "descricao", falls to descending Cod and ignores direcaoOrdem.
            switch (ordem)
            {
                case "Cod":
                    _medidorUmidade = (direcaoOrdem == SortDirection.Descending) ?
                        _medidorUmidade.OrderByDescending(x => x.Cod) :
                        _medidorUmidade.OrderBy(x => x.Cod);
                    break;
                case "Descricao":
                    _medidorUmidade = (direcaoOrdem == SortDirection.Descending) ?
                        _medidorUmidade.OrderByDescending(x => x.Descricao) :
                        _medidorUmidade.OrderBy(x => x.Descricao);
                    break;

                default:
                    // Descending Cod shows the most recent codes first.
                    _medidorUmidade = _medidorUmidade.OrderByDescending(x => x.Cod);
                    break;
            }
            return _medidorUmidade;
        }
    }
}
