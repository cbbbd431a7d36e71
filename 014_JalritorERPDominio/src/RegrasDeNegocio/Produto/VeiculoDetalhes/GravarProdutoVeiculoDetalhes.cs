/*
 * Saves vehicle details for a product stock entry: Gravar either loads the existing row by Cod
 * when Edit is set or creates a new one, copies the input fields onto it, runs the entity's
 * Validar, then attaches it to the context as modified or added. Writing to the database happens
 * only when persisteEntidade is true, so a caller sharing the context can batch this with other
 * changes and call SaveChanges itself.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes.Entidades;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes
{
    public class GravarProdutoVeiculoDetalhes
    {
        /// <summary>
        /// Context shared with the caller when one is passed in; otherwise this class creates its
        /// own, and changes left unsaved then stay only in that private context.
        /// </summary>
        private DataBaseEntities db;

        public GravarProdutoVeiculoDetalhes(DataBaseEntities db)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Returns the tracked entity whether or not it was saved.
        /// </summary>
        public TAB_ProdutosVeiculosDetalhes Gravar(ProdutoVeiculoDetalhes produtoVeiculoDetalhes, bool persisteEntidade)
        {
            try
            {
                TAB_ProdutosVeiculosDetalhes veiculoDetalhes = new TAB_ProdutosVeiculosDetalhes();

                Util.TipoDeValidacao tipoDeValidacao = Util.TipoDeValidacao.Incluir;

                // se for Edit
                if (produtoVeiculoDetalhes.Edit)
                {
                    // Find returns the row tracked by the context, so the values copied below
                    // overwrite it in place.
                    veiculoDetalhes = db.TAB_ProdutosVeiculosDetalhes.Find(produtoVeiculoDetalhes.Cod);
                    if (veiculoDetalhes == null)
                        throw new RegraDeNegocioException("Detalhes do Veículo não encontrado, não foi possível realizar a atualização.");

                    tipoDeValidacao = Util.TipoDeValidacao.Alterar;
                }

                veiculoDetalhes.CodProdutosEstoque = produtoVeiculoDetalhes.CodProdutosEstoque;
                veiculoDetalhes.CodUsuarios = produtoVeiculoDetalhes.CodUsuarios;
                veiculoDetalhes.AnoFabricacao = produtoVeiculoDetalhes.AnoFabricacao;
                veiculoDetalhes.AnoModelo = produtoVeiculoDetalhes.AnoModelo;
                veiculoDetalhes.CapacidadeMaximaLotacao = produtoVeiculoDetalhes.CapacidadeMaximaLotacao;
                veiculoDetalhes.CapacidadeMaximaTracao = produtoVeiculoDetalhes.CapacidadeMaximaTracao;
                veiculoDetalhes.Cilindradas = produtoVeiculoDetalhes.Cilindradas;
                veiculoDetalhes.Chassi = produtoVeiculoDetalhes.Chassi;
                veiculoDetalhes.CodigoCor = produtoVeiculoDetalhes.CodigoCor;
                veiculoDetalhes.DescricaoCor = produtoVeiculoDetalhes.DescricaoCor;
                // The nullable int is converted through its text to the ModelERP enum;
                // CondicaoVeiculo and TipoVeiculo go through the same conversion.
                veiculoDetalhes.CodigoCorDenatran = EnumHelper.RetornaEnum<CodigoCorDenatran>(produtoVeiculoDetalhes.CodigoCorDenatran.ToString());
                veiculoDetalhes.CodigoMarcaModelo = produtoVeiculoDetalhes.CodigoMarcaModelo;
                veiculoDetalhes.CondicaoVeiculo = EnumHelper.RetornaEnum<CondicaoVeiculoDetalhe>(produtoVeiculoDetalhes.CondicaoVeiculo.ToString());
                veiculoDetalhes.DistanciaEntreEixos = produtoVeiculoDetalhes.DistanciaEntreEixos;
                veiculoDetalhes.EspecieVeiculo = produtoVeiculoDetalhes.EspecieVeiculo;
                veiculoDetalhes.NumeroMotor = produtoVeiculoDetalhes.NumeroMotor;
                veiculoDetalhes.NumeroSerie = produtoVeiculoDetalhes.NumeroSerie;
                veiculoDetalhes.Potencia = produtoVeiculoDetalhes.Potencia;
                veiculoDetalhes.TipoCombustivel = produtoVeiculoDetalhes.TipoCombustivel;
                veiculoDetalhes.TipoPintura = produtoVeiculoDetalhes.TipoPintura;
                veiculoDetalhes.TipoVeiculo = EnumHelper.RetornaEnum<TipoVeiculoDetalhes>(produtoVeiculoDetalhes.TipoVeiculo.ToString());
                veiculoDetalhes.CondicaoVIN = produtoVeiculoDetalhes.CondicaoVIN;

                // Validation runs after every field is copied, so it sees the final values; a null
                // company or product code reaches it as 0.
                veiculoDetalhes.Validar(tipoDeValidacao, this.db, produtoVeiculoDetalhes.CodEmpresas.GetValueOrDefault(), produtoVeiculoDetalhes.CodProdutos.GetValueOrDefault());

                // An edited row is marked Modified so all its columns are written on save; a new
                // row is added so SaveChanges inserts it.
                if (produtoVeiculoDetalhes.Edit)
                    this.db.Entry(veiculoDetalhes).State = EntityState.Modified;
                else
                    this.db.TAB_ProdutosVeiculosDetalhes.Add(veiculoDetalhes);

                if (persisteEntidade)
                    this.db.SaveChanges();

                return veiculoDetalhes;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures, including the not-found case above, are rethrown with
                // the same message and the original as inner exception; any other exception
                // propagates unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
