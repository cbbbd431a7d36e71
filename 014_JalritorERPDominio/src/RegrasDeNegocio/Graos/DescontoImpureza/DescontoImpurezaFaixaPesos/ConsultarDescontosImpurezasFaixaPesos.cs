/*
 * Builds an unexecuted, read-only query of the weight bands that belong to one impurity discount.
 * It projects each band's code, start weight, end weight and discount percentage, then applies the
 * sort chosen by the caller. The result is wrapped with AsExpandable, so LinqKit predicates the
 * caller adds later can still be expanded.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using System.Web.UI.WebControls;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos.Entidades;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos
{

    public sealed class ConsultarDescontosImpurezasFaixaPesos
    {
        private readonly DataBaseEntities _db;
        public ConsultarDescontosImpurezasFaixaPesos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_DescontoImpurezaFaixaPesos> CarregarDados(int codDescontoImpureza,
                                                                       string ordem = "",
                                                                       SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Only bands whose CodDescontoImpureza equals the given code are kept; a code with no
            // bands yields an empty query, not an error.
            var query = _db.TAB_DescontosImpurezasFaixaPesos.AsNoTracking().Where(di => di.CodDescontoImpureza == codDescontoImpureza).Select(di => new MV_DescontoImpurezaFaixaPesos
            {
                Cod = di.Cod,
                PesoInicial = di.PesoInicial,
                PesoFinal = di.PesoFinal,
                PercentualDesconto = di.PercentualDesconto
            });

            bool direcao = Evvavex.Util.ConversorHelper.Bool(direcaoOrdem.Equals(SortDirection.Ascending));
            // ordem must equal a property name of MV_DescontoImpurezaFaixaPesos. Any other value,
            // including the default empty string, gives PesoInicial descending and ignores
            // direcaoOrdem. For example, ("PesoFinal", Ascending) puts the smallest final weight
            // first.
            switch (ordem)
            {
                case nameof(MV_DescontoImpurezaFaixaPesos.Cod):
                    query = direcao ? query.OrderBy(x => x.Cod) : query.OrderByDescending(x => x.Cod);
                    break;
                case nameof(MV_DescontoImpurezaFaixaPesos.PesoInicial):
                    query = direcao ? query.OrderBy(x => x.PesoInicial) : query.OrderByDescending(x => x.PesoInicial);
                    break;
                case nameof(MV_DescontoImpurezaFaixaPesos.PesoFinal):
                    query = direcao ? query.OrderBy(x => x.PesoFinal) : query.OrderByDescending(x => x.PesoFinal);
                    break;
                case nameof(MV_DescontoImpurezaFaixaPesos.PercentualDesconto):
                    query = direcao ? query.OrderBy(x => x.PercentualDesconto) : query.OrderByDescending(x => x.PercentualDesconto);
                    break;
                default:
                    query = query.OrderByDescending(x => x.PesoInicial);
                    break;
            }

            return query.AsExpandable();
        }
    }
}
