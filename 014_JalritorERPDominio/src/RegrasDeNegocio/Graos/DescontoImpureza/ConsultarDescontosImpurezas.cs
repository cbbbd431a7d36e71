/*
 * Builds an unexecuted, read-only query of impurity discounts joined to their culture types,
 * projected into MV_DescontoImpureza with display texts, optionally filtered by description and
 * then sorted. The database is only hit when the caller enumerates the result, so filters or
 * paging added afterwards still run in SQL.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Entidades;
using System.Web.UI.WebControls;
using System.Linq;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Enumerados;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza
{
    public sealed class ConsultarDescontosImpurezas
    {
        private readonly DataBaseEntities _db;
        public ConsultarDescontosImpurezas(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_DescontoImpureza> CarregarDados(string descricaoDescontoImpureza,
                                                                       string ordem = "",
                                                                       SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Inner join: a discount whose CodCulturasTipos matches no culture type row is
            // dropped. Only TipoImpureza.Impureza shows "Tipo Impureza"; Ardido and NaoDefinido
            // both show "Ardido".
            var query = _db.TAB_DescontosImpurezas.AsNoTracking().Join(_db.TAB_CulturasTipos.AsNoTracking(), di => di.CodCulturasTipos, ctu => ctu.Cod, (di, ctu) => new MV_DescontoImpureza
            {
                Cod = di.Cod,
                TipoImpureza = di.TipoImpureza,
                CodCulturasTipos = di.CodCulturasTipos,
                Descricao = di.Descricao,
                DescricaoTipoImpureza = di.TipoImpureza == TipoImpureza.Impureza ? "Tipo Impureza" : "Ardido",
                DescricaoCulturasTipos = ctu.Descricao
            });

            // Starting from True means a blank search excludes nothing.
            var predicate = PredicateBuilder.True<MV_DescontoImpureza>();

            if (!string.IsNullOrWhiteSpace(descricaoDescontoImpureza))
                predicate = predicate.And(x => x.Descricao.Contains(descricaoDescontoImpureza));

            // AsExpandable lets LinqKit expand the composed predicate before the provider
            // translates it.
            query = query.AsExpandable().Where(predicate);

            bool direcao = Evvavex.Util.ConversorHelper.Bool(direcaoOrdem.Equals(System.Web.UI.WebControls.SortDirection.Ascending));
            // DescricaoTipoImpureza sorts by the enum value and DescricaoCulturasTipos by the
            // culture type code, not by the texts shown. An empty, null or unknown ordem gives Cod
            // descending whatever the direction.
            switch (ordem)
            {
                case nameof(MV_DescontoImpureza.Descricao):
                    query = direcao ? query.OrderBy(x => x.Descricao) : query.OrderByDescending(x => x.Descricao);
                    break;
                case nameof(MV_DescontoImpureza.DescricaoTipoImpureza):
                    query = direcao ? query.OrderBy(x => x.TipoImpureza) : query.OrderByDescending(x => x.TipoImpureza);
                    break;
                case nameof(MV_DescontoImpureza.DescricaoCulturasTipos):
                    query = direcao ? query.OrderBy(x => x.CodCulturasTipos) : query.OrderByDescending(x => x.CodCulturasTipos);
                    break;
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
