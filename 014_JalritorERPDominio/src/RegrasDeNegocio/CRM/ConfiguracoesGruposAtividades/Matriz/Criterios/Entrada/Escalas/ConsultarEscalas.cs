/*
 * Computes the total weight reachable by a matrix's active entry criteria and deletes entry
 * scales. Each class works on a supplied DataBaseEntities context or creates its own.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas
{
    public class ConsultarEscalas
    {
        private DataBaseEntities _db;

        public ConsultarEscalas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Joins the matrix's active criteria with their active scales, keeps the largest Peso for
        /// each criterion and sums those maxima. Example: criterion A has weights 1 and 3,
        /// criterion B has weights 2 and 5, giving 3 + 5 = 8. With no matching rows, DefaultIfEmpty
        /// yields a single 0, so the result is 0. ValidaCriteriosSaida compares the total width of
        /// the output ranges against this value.
        /// </summary>
        public int RetornarPesoTotal(int codAtividadesGruposMatriz)
        {
            return _db.crm_TAB_AtividadesGruposMatrizCriteriosEntrada.AsNoTracking()
                .        Join(_db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas, criterio => criterio.Cod, escala => escala.CodAtividadesGruposMatrizCriteriosEntrada, (criterio, escala) => new { criterio, escala })
                .Where(x => x.criterio.CodAtividadesGruposMatriz == codAtividadesGruposMatriz && x.criterio.Ativo == true && x.escala.Ativo == true)
                .GroupBy(g => g.escala.CodAtividadesGruposMatrizCriteriosEntrada, g => g.escala).Select(g => g.Max(x => x.Peso))
                .DefaultIfEmpty()
                .Sum();
        }
    }
    public class ExcluirEscalas
    {
        private DataBaseEntities _db;

        public ExcluirEscalas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Finds the scale by key and runs its delete validation, then marks it removed. It saves
        /// only when PersisteEntidade is true. A missing scale raises RegraDeNegocioException,
        /// which is rethrown wrapped with the same message.
        /// </summary>
        public void Excluir(int codAtividadesGruposMatrizCriteriosEscalas, bool PersisteEntidade)
        {
            try
            {
                crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas entidade = _db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas.Find(codAtividadesGruposMatrizCriteriosEscalas);
                if (entidade == null)
                    throw new RegraDeNegocioException("Escala não foi encontrada, não foi possível realizar a exclusão.");

                entidade.Validar(Util.TipoDeValidacao.Deletar, _db);

                _db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas.Remove(entidade);

                if (PersisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
