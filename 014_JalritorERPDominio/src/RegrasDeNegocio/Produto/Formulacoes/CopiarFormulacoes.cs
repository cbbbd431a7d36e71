/*
 * Creates a new formulation for a destination product by copying an existing formulation with its
 * components and each component's processes. The whole graph is then inserted with one
 * SaveChanges. Descricao and the destination product come from the request model; the other values
 * come from the source rows. Each copied process, each component and the new formulation are
 * validated for insertion, and the formulation is added to the context only after all of them.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes
{
    public class CopiarFormulacoes
    {
        private DataBaseEntities _db;

        public CopiarFormulacoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_ProdutosFormulacoes Copiar(MV_CopiarFormulacoes mvCopiarFormulacoes)
        {
            try
            {
                // The source is looked up by primary key, using the value in CodProdutos of the
                // request model. If no row is found, a business rule exception is raised.
                var formulacoesOrigem = _db.TAB_ProdutosFormulacoes.Find(mvCopiarFormulacoes.CodProdutos);

                if (formulacoesOrigem == null)
                    throw new RegraDeNegocioException("Formulação não encontrada para copiar.");


                TAB_ProdutosFormulacoes formulacoesDestino = new TAB_ProdutosFormulacoes();
                formulacoesDestino.Descricao = mvCopiarFormulacoes.Descricao;
                formulacoesDestino.CodProdutos = mvCopiarFormulacoes.CodProdutosDestino;
                formulacoesDestino.Observacao = formulacoesOrigem.Observacao;
                formulacoesDestino.CodUsuarios = formulacoesOrigem.CodUsuarios;
                // The copy is never marked as the default formulation.
                formulacoesDestino.Padrao = false;


                // A null or empty component collection copies only the formulation header.
                if (formulacoesOrigem.TAB_ProdutosFormulacoesComponentes?.Count > 0)
                {
                    foreach (var item in formulacoesOrigem.TAB_ProdutosFormulacoesComponentes)
                    {
                        // Each component reaches the new formulation by being added to its
                        // TAB_ProdutosFormulacoesComponentes collection below. Each copied process
                        // reaches its component the same way, through the component's
                        // TAB_ProcessosComponentes collection.
                        var componenteDestino = new TAB_ProdutosFormulacoesComponentes();
                        componenteDestino.CodProdutosFormulacoes = formulacoesDestino.Cod;
                        componenteDestino.CodComponentes = item.CodComponentes;
                        // Components take the destination product, not the source's.
                        componenteDestino.CodProdutos = mvCopiarFormulacoes.CodProdutosDestino;
                        componenteDestino.CalcularQuantidadePorUnidade = item.CalcularQuantidadePorUnidade;
                        componenteDestino.CodUsuarios = item.CodUsuarios;
                        componenteDestino.Quantidade = item.Quantidade;
                        componenteDestino.PercentualPerda = item.PercentualPerda;
                        componenteDestino.CalcularQuantidadePorUnidade = item.CalcularQuantidadePorUnidade;

                        if (item.TAB_ProcessosComponentes?.Count > 0)
                        {
                            foreach (var processo in item.TAB_ProcessosComponentes)
                            {
                                var processoComponente = new TAB_ProcessosComponentes();
                                processoComponente.CodProdutosComponentes = componenteDestino.Cod;
                                processoComponente.CodProcessos = processo.CodProcessos;
                                processoComponente.Observacoes = processo.Observacoes;
                                processoComponente.CodMaquinas = processo.CodMaquinas;
                                processoComponente.Ferramenta = processo.Ferramenta;
                                processoComponente.Seq = processo.Seq;
                                processoComponente.TempoOperacao = processo.TempoOperacao;
                                processoComponente.TempoPreparo = processo.TempoPreparo;
                                processoComponente.TempoSetup = processo.TempoSetup;
                                // Processes are validated for insertion before the component that
                                // holds them.
                                processoComponente.Validar(TipoDeValidacao.Inserir, _db);
                                componenteDestino.TAB_ProcessosComponentes.Add(processoComponente);
                            }
                        }

                        componenteDestino.Validar(TipoDeValidacao.Inserir, _db, true);
                        formulacoesDestino.TAB_ProdutosFormulacoesComponentes.Add(componenteDestino);
                    }
                }

                formulacoesDestino.Validar(TipoDeValidacao.Inserir, _db, false);

                _db.TAB_ProdutosFormulacoes.Add(formulacoesDestino);
                _db.SaveChanges();

                return formulacoesDestino;
            }
            catch (RegraDeNegocioException re)
            {
                // Business rule exceptions are rethrown with the original kept as the inner
                // exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(re.Message, re);
            }
        }
    }
}
