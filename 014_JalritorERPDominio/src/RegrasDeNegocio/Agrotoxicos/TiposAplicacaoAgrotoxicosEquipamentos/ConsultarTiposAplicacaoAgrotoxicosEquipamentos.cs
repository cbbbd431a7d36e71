/*
 * Builds a query listing the equipment links of one application type. Each link row is joined to
 * its equipment to get the description, then filtered by type code and sorted by that description.
 * The IQueryable is deferred, so the caller can add paging or further conditions before it runs.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos.Entidades;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos
{
    public class ConsultarTiposAplicacaoAgrotoxicosEquipamentos
    {
        private DataBaseEntities _db;
        public ConsultarTiposAplicacaoAgrotoxicosEquipamentos(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// codTiposAplicacao is always applied. With the default 0, only links whose type code is 0
        /// are returned.
        /// </summary>
        public IQueryable<MV_TiposAplicacaoAgrotoxicosEquipamentos> Consultar(SortDirection sentido, int codTiposAplicacao = 0)
        {
            // The Where plus DefaultIfEmpty pair forms a left join. A link whose equipment row is
            // missing still appears, with a null DescricaoEquipamento.
            IQueryable<MV_TiposAplicacaoAgrotoxicosEquipamentos> consulta = from relacao in _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos
                                                                           from equipamento in _db.agrotoxico_TAB_Equipamentos.Where(x => x.Cod == relacao.CodEquipamentos).DefaultIfEmpty()
                                                                           select new MV_TiposAplicacaoAgrotoxicosEquipamentos
                                                                           {
                                                                               Cod = relacao.Cod,
                                                                               CodEquipamentos = relacao.CodEquipamentos,
                                                                               CodTiposAplicacaoAgrotoxicos = relacao.CodTiposAplicacaoAgrotoxicos,
                                                                               DescricaoEquipamento = equipamento.Descricao
                                                                           };

            ExpressionStarter<MV_TiposAplicacaoAgrotoxicosEquipamentos> filtro = PredicateBuilder.True<MV_TiposAplicacaoAgrotoxicosEquipamentos>();
            // The filter is an equality test, so exactly one type's links come back. For example,
            // type 7 yields only rows with CodTiposAplicacaoAgrotoxicos 7.
            filtro = filtro.And(x => x.CodTiposAplicacaoAgrotoxicos == codTiposAplicacao);
            consulta = consulta.AsExpandable().Where(filtro);

            // Only Descending reverses the order. Ascending sorts by equipment description A to Z,
            // with null descriptions from the left join placed by the database's null ordering.
            if (sentido == SortDirection.Descending)
                consulta = consulta.OrderByDescending(x => x.DescricaoEquipamento);
            else
                consulta = consulta.OrderBy(x => x.DescricaoEquipamento);

            return consulta;
        }
    }
}
