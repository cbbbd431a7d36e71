/*
 * Returns a deferred query of one unit of measure's integration codes, projected into
 * UnidadesMedidasIntegracoes and sorted by integration type and then by code. A supplied context
 * lets the query run against the caller's DataBaseEntities.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
    public class ConsultarUnidadeMedidaIntegracoes
    {
        DataBaseEntities _db;

        public ConsultarUnidadeMedidaIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The query is not executed here, so the caller can compose more operators on it before
        /// enumerating.
        /// </summary>
        public IQueryable<UnidadesMedidasIntegracoes> CarregarDados(int codUnidadesMedidas)
        {
            // When Descricao is null, it falls back to CodigoIntegracao as text. For example, a
            // row with code 120 and no description shows "120".
            IQueryable<UnidadesMedidasIntegracoes> query = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes
                .Where(integracoes => integracoes.CodUnidadesMedidas == codUnidadesMedidas)
                .Select(integracoes => new UnidadesMedidasIntegracoes
                {
                    Cod = integracoes.Cod,
                    CodUnidadesMedidas = integracoes.CodUnidadesMedidas,
                    TipoIntegracao = integracoes.TipoIntegracao,
                    CodigoIntegracao = integracoes.CodigoIntegracao,
                    Descricao = integracoes.Descricao == null ? integracoes.CodigoIntegracao.ToString() : integracoes.Descricao
                });

            // The sort is applied after the projection and orders on the projected fields. Sorting
            // by TipoIntegracao first keeps each integration system's codes together in ascending
            // code order.
            query = query
                .OrderBy(x => x.TipoIntegracao)
                .ThenBy(x => x.CodigoIntegracao);

            return query;
        }
    }
}
