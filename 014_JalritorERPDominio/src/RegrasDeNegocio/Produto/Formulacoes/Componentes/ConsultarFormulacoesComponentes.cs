/*
 * Builds a deferred query that lists the components of one product formulation, each joined to its
 * product row for reference, description and unit value, and sorted by the stored order. Each call
 * projects rows into MV_FormulacoesComponentes with Custo at zero and Editar off. When the
 * session's client code is 124, a second projection takes the unit value from the database
 * function FUN_CustoCotacaoLiquidoComponentes instead. No database work runs until the caller
 * enumerates the result.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Formulacoes.Componentes
{
    public class ConsultarFormulacoesComponentes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// With no context given, a new one is created, so the query is bound to whichever context
        /// this instance holds.
        /// </summary>
        public ConsultarFormulacoesComponentes(DataBaseEntities db = null)
        {
            _db = db != null ? db : new DataBaseEntities();
        }

        public IQueryable<MV_FormulacoesComponentes> CarregarDados(int codProdutosFormulacoes, string ordem = "")
        {
            // This is an inner join, so a component whose CodComponentes has no matching product
            // is left out of the result.
            var query = from fc in _db.TAB_ProdutosFormulacoesComponentes
                        join prod in _db.TAB_Produtos on fc.CodComponentes equals prod.Cod
                        select new { fc, prod };

            query = query.Where(x => x.fc.CodProdutosFormulacoes == codProdutosFormulacoes);

            var retorno = query
                        .Select(x => new MV_FormulacoesComponentes()
                        {
                            Cod = x.fc.Cod,
                            CodComponentes = x.fc.CodComponentes,
                            CodProdutosFormulacoes = x.fc.CodProdutosFormulacoes,
                            Ordem = x.fc.Ordem ?? 0,
                            Referencia = x.prod.Referencia,
                            Descricao = x.prod.Descricao,
                            Custo = 0.00m,
                            ValorUnitario = x.prod.CustoCotacaoLiquido ?? 0.0000m,
                            Quantidade = x.fc.Quantidade,
                            PercentualPerda = x.fc.PercentualPerda,
                            CalcularQuantidadePorUnidade = x.fc.CalcularQuantidadePorUnidade,
                            Editar = false
                        });

            // The session check runs when this method is called, not when the query is enumerated.
            if (_db.SessionUser.CodigoCliente == 124)
            {
                retorno = retorno.Select(fc => new MV_FormulacoesComponentes()
                {
                    Cod = fc.Cod,
                    CodComponentes = fc.CodComponentes,
                    CodProdutosFormulacoes = fc.CodProdutosFormulacoes,
                    Ordem = fc.Ordem,
                    Referencia = fc.Referencia,
                    Descricao = fc.Descricao,
                    Custo = 0.00m,
                    ValorUnitario = _db.FUN_CustoCotacaoLiquidoComponentes(fc.CodComponentes) ?? fc.ValorUnitario,
                    Quantidade = fc.Quantidade,
                    PercentualPerda = fc.PercentualPerda,
                    CalcularQuantidadePorUnidade = fc.CalcularQuantidadePorUnidade,
                    Editar = fc.Editar
                });
            }

            retorno = retorno.OrderBy(x => x.Ordem);

            return retorno;
        }
    }
}
