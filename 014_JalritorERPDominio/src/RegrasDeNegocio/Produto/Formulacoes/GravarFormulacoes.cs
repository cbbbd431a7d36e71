/*
 * Inserts or updates a formulation from its view model. Each component in the model is passed,
 * together with the formulation entity, to GravarFormulacoesComponentes on the same context; the
 * formulation is then validated and registered. Editar decides the path: true loads the existing
 * row and validates as Alterar, and false builds a new row and validates as Inserir. SaveChanges
 * runs only when persisteEntidade is true; otherwise the pending changes are left for the caller
 * to save.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes
{
    public class GravarFormulacoes
    {
        private DataBaseEntities _db;

        public GravarFormulacoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_ProdutosFormulacoes Gravar(MV_Formulacoes mvFormulacoes, bool persisteEntidade, bool copiandoFormulacao = false)
        {
            try
            {
                var entidade = new TAB_ProdutosFormulacoes();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;

                if (mvFormulacoes.Editar)
                {
                    // An edit whose Cod is not found raises a business rule exception before
                    // anything is changed.
                    entidade = _db.TAB_ProdutosFormulacoes.Find(mvFormulacoes.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Formulação não encontrada para ser editada.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }

                entidade.CodProdutos = mvFormulacoes.CodProdutos;
                entidade.CodUsuarios = mvFormulacoes.CodUsuarios;
                entidade.Descricao = mvFormulacoes.Descricao;
                entidade.Observacao = mvFormulacoes.Observacao;
                entidade.Padrao = mvFormulacoes.Padrao;

                if (mvFormulacoes.FormulacoesComponentes.Count > 0)
                {
                    var gravarComponentes = new GravarFormulacoesComponentes(_db);
                    foreach (var item in mvFormulacoes.FormulacoesComponentes)
                    {
                        gravarComponentes.Gravar(item, false, entidade);
                    }
                }

                // copiandoFormulacao is passed to validation as its third argument, and is false
                // unless the caller sets it.
                entidade.Validar(tipoDeValidacao, _db, copiandoFormulacao);

                if (mvFormulacoes.Editar)
                    _db.Entry(entidade).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosFormulacoes.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException re)
            {
                throw new RegraDeNegocioException(re.Message, re);
            }
        }
    }
}
