/*
 * Builds a read-only query listing the exit criteria of one matrix. Each criterion is joined to
 * its priority, so the priority's description replaces its code. Rows are ordered by the start of
 * the weight range and projected into MV_CriterioSaida.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida
{
    public class ConsultarCriteriosSaida
    {
        private DataBaseEntities _db;

        public ConsultarCriteriosSaida(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_CriterioSaida> CarregarDados(
            int codAtividadesGruposMatriz)
        {

            IQueryable<MV_CriterioSaida> entidades = null;

            // AsNoTracking keeps these rows out of the change tracker, so reading them adds no
            // entities to a context that may also be used for saves. The inner join drops any
            // criterion whose priority code has no matching priority row.
            entidades = _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.AsNoTracking()
                .Join(_db.crm_TAB_AtividadesPrioridades,
                    criterios => criterios.CodAtividadesPrioridades,
                    prioridades => prioridades.Cod,
                    (criterios, prioridades) => new {criterios, prioridades})
                .Where(h => h.criterios.CodAtividadesGruposMatriz == codAtividadesGruposMatriz).OrderBy(
                    h => h.criterios.ValorInicialFaixaPeso)
                .Select(h => new MV_CriterioSaida {
                    Cod = h.criterios.Cod,
                    CodAtividadesGruposMatriz = h.criterios.CodAtividadesGruposMatriz,
                    ValorInicialFaixaPeso = h.criterios.ValorInicialFaixaPeso,
                    ValorFinalFaixaPeso = h.criterios.ValorFinalFaixaPeso,
                    Prioridade = h.prioridades.Descricao
                });

            return entidades;
        }
    }
}
