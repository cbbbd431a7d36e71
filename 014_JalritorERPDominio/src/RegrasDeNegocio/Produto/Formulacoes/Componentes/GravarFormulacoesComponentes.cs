/*
 * Maps a component view model onto its table entity and queues it in the context as a new row or
 * as an update. When Editar is set, the row is loaded by Cod and validated as an alteration.
 * Otherwise a fresh entity is validated for persistence. Nested process entries go through
 * GravarProcessosComponentes on the same context and are linked to this component entity. The
 * persisteEntidade argument decides whether SaveChanges runs here or is left to the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Processos.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Processos.Componentes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes {
    public class GravarFormulacoesComponentes {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing an existing context lets several save classes share one unit of work. Without
        /// one, a private context is created.
        /// </summary>
        public GravarFormulacoesComponentes(DataBaseEntities db = null) {
            if (db == null) _db = new DataBaseEntities(); else _db = db;
        }

        public TAB_ProdutosFormulacoesComponentes Gravar(MV_FormulacoesComponentes mvFormulacoesComponentes, bool persisteEntidade, TAB_ProdutosFormulacoes tab_ProdutosFormulacoes = null) {
            try {
                TAB_ProdutosFormulacoesComponentes tab_ProdutosFormulacoesComponentes = new TAB_ProdutosFormulacoesComponentes();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Persistir;
                if (mvFormulacoesComponentes.Editar) {
                    tab_ProdutosFormulacoesComponentes = _db.TAB_ProdutosFormulacoesComponentes.Find(mvFormulacoesComponentes.Cod);
                    if (tab_ProdutosFormulacoesComponentes == null) throw new RegraDeNegocioException("Componente da formulação não encontrado para ser editado.");
                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }
                // A positive key links the component to an existing formulation. Otherwise the
                // navigation property is set to the passed entity, which stays null when the
                // caller omits it.
                if (mvFormulacoesComponentes.CodProdutosFormulacoes > 0) {
                    tab_ProdutosFormulacoesComponentes.CodProdutosFormulacoes = mvFormulacoesComponentes.CodProdutosFormulacoes;
                }
                else {
                    tab_ProdutosFormulacoesComponentes.TAB_ProdutosFormulacoes = tab_ProdutosFormulacoes;
                }
                tab_ProdutosFormulacoesComponentes.CodComponentes = mvFormulacoesComponentes.CodComponentes;
                tab_ProdutosFormulacoesComponentes.Quantidade = mvFormulacoesComponentes.Quantidade;
                tab_ProdutosFormulacoesComponentes.PercentualPerda = mvFormulacoesComponentes.PercentualPerda;
                tab_ProdutosFormulacoesComponentes.CalcularQuantidadePorUnidade = mvFormulacoesComponentes.CalcularQuantidadePorUnidade;
                tab_ProdutosFormulacoesComponentes.ArredondarQuantidade = mvFormulacoesComponentes.ArredondarQuantidade;
                // Runs only when nested entries exist. Each one is handed the shared context and
                // this component entity as its parent, before validation and before Add.
                if (mvFormulacoesComponentes.ProcessosComponentes.Count > 0) {
                    GravarProcessosComponentes gravarProcessosComponentes = new GravarProcessosComponentes(_db);
                    foreach (MV_ProcessosComponentes mvProcessosComponentes in mvFormulacoesComponentes.ProcessosComponentes) {
                        gravarProcessosComponentes.Gravar(mvProcessosComponentes, false, tab_ProdutosFormulacoesComponentes);
                    }
                }
                // Validation runs after all fields and children are set, so it checks the final
                // state. The mode is Alterar for edits and Persistir otherwise.
                tab_ProdutosFormulacoesComponentes.Validar(tipoDeValidacao, _db, true);
                // Edited entities are marked Modified so their columns are updated, and new ones
                // are added so SaveChanges inserts them.
                if (mvFormulacoesComponentes.Editar) _db.Entry(tab_ProdutosFormulacoesComponentes).State = System.Data.Entity.EntityState.Modified; else _db.TAB_ProdutosFormulacoesComponentes.Add(tab_ProdutosFormulacoesComponentes);
                // When persisteEntidade is false, nothing is written yet and the entity stays
                // pending in _db until the caller saves.
                if (persisteEntidade) _db.SaveChanges();
                return tab_ProdutosFormulacoesComponentes;
            }
            catch (RegraDeNegocioException ex) {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
