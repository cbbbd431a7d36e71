/*
 * Builds a deferred query of vehicle details joined to their stock rows and narrowed by optional
 * filters. CarregarDados projects each TAB_ProdutosVeiculosDetalhes row, together with its
 * matching TAB_ProdutosEstoque row, into MV_ProdutoVeiculoDetalhes. It then composes a LinqKit
 * predicate from the filters that are set. Nothing runs against the database until the caller
 * enumerates the returned IQueryable.
 */
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes
{
    using Entidades;

    public class ConsultarProdutoVeiculoDetalhes
    {
        private DataBaseEntities db;

        public ConsultarProdutoVeiculoDetalhes(DataBaseEntities db = null)
        {

            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }


        /// <summary>
        /// Carrega os dados de ProdutoVeiculoDetalhes com base no filtro informado.
        /// </summary>
        /// <param name="filtros">Filtros com empresa, produto, lote, tipo de estoque e chassi.</param>
        public IQueryable<MV_ProdutoVeiculoDetalhes> CarregarDados(FiltrosProdutoVeiculoDetalhes filtros)
        {
            IQueryable<MV_ProdutoVeiculoDetalhes> dados;

            var produtosveiculosdetalhes = db.TAB_ProdutosVeiculosDetalhes;
            IQueryable<MV_ProdutoVeiculoDetalhes> consulta;

            // The second from with Where acts as an inner join, so a detail row with no matching
            // stock row, including one whose CodProdutosEstoque is null, is left out of the
            // result.
            consulta =
                from v in produtosveiculosdetalhes
                from e in db.TAB_ProdutosEstoque.Where(x => v.CodProdutosEstoque == (int?)x.Cod)
                select new MV_ProdutoVeiculoDetalhes
                {
                    Cod = v.Cod,
                    CodEmpresas = e.CodEmpresas,
                    CodProdutosEstoque = v.CodProdutosEstoque ?? 0,
                    CodProdutos = e.CodProdutos,
                    Lote = e.Lote,
                    TipoEstoque = e.TipoEstoque,

                    AnoFabricacao = v.AnoFabricacao,
                    AnoModelo = v.AnoModelo,
                    CapacidadeMaximaLotacao = v.CapacidadeMaximaLotacao,
                    CapacidadeMaximaTracao = v.CapacidadeMaximaTracao,
                    Chassi = v.Chassi,
                    Cilindradas = v.Cilindradas,
                    CodigoCor = v.CodigoCor,
                    CodigoCorDenatran = v.CodigoCorDenatran,
                    CodigoMarcaModelo = v.CodigoMarcaModelo,
                    CondicaoVeiculo = v.CondicaoVeiculo,
                    DescricaoCor = v.DescricaoCor,
                    DistanciaEntreEixos = v.DistanciaEntreEixos,
                    EspecieVeiculo = v.EspecieVeiculo,
                    NumeroMotor = v.NumeroMotor,
                    NumeroSerie = v.NumeroSerie,
                    CondicaoVIN = v.CondicaoVIN,
                    TipoVeiculo = v.TipoVeiculo,
                    TipoCombustivel = v.TipoCombustivel,
                    TipoPintura = v.TipoPintura,
                    Potencia = v.Potencia
                };

            // Starting from True means an empty set of filters returns every joined row; each
            // filter that is set is ANDed onto the predicate.
            var predicate = LinqKit.PredicateBuilder.True<MV_ProdutoVeiculoDetalhes>();

            // Codes of zero or less and blank strings count as unset; for example, CodEmpresas 0
            // adds no company condition.
            if (filtros.CodEmpresas > 0)
                predicate = predicate.And(x => x.CodEmpresas == filtros.CodEmpresas);
            if (filtros.CodProdutos > 0)
                predicate = predicate.And(x => x.CodProdutos == filtros.CodProdutos);
            if (!string.IsNullOrWhiteSpace(filtros.Lote))
                predicate = predicate.And(x => x.Lote == filtros.Lote);
            if (filtros.TipoEstoque > 0)
                predicate = predicate.And(x => x.TipoEstoque == filtros.TipoEstoque);
            if (!string.IsNullOrWhiteSpace(filtros.Chassi))
                predicate = predicate.And(x => x.Chassi == filtros.Chassi);

            // AsExpandable lets LinqKit expand the combined predicate into a form the query
            // provider can translate to SQL.
            consulta = consulta.AsExpandable().Where(predicate);
            dados = consulta;
            return dados;
        }
    }
}
