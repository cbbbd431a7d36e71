// The forms of the stock adjustment the data importers (ImportadorDados: stock and costs, grids,
// products) call: the adjustment with the choice to save, and the details (manufacture and expiry) of
// a product's lot.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    using System;
    using System.Linq;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;

    public partial class Estoque
    {
        private MV_Produto _produtoImportador;
        private System.Collections.Generic.List<TAB_ProdutosEstoque> _estoquesImportador;

        /// <summary>
        /// The product importer's form: the product, not saved yet, is described by produto (read
        /// instead of its row), and a new stock row goes to estoquesImportar, saved with the
        /// importer's batch, instead of the context. Returns this instance for the adjustment.
        /// </summary>
        public Estoque asImportador(MV_Produto produto, ref System.Collections.Generic.List<TAB_ProdutosEstoque> estoquesImportar)
        {
            _produtoImportador = produto;
            _estoquesImportador = estoquesImportar;
            return this;
        }

        /// <summary>
        /// The stock adjustment, saved on the context only when persisteEntidade is set (whichever
        /// context it is). The adjustment's minimum and maximum stock go on the stock row, and its
        /// manufacture and expiry dates, when given, on the lot's details.
        /// </summary>
        public TAB_ProdutosEstoque AcertoEstoque(AcertoEstoque AcertoEstoque, bool persisteEntidade)
        {
            bool executaTransacao = ExecutaTransacao;
            ExecutaTransacao = false;
            try
            {
                TAB_ProdutosEstoque ret = this.AcertoEstoque(AcertoEstoque);
                ret.EstoqueMinimo = AcertoEstoque.EstoqueMinimo;
                ret.EstoqueMaximo = AcertoEstoque.EstoqueMaximo;

                if (!String.IsNullOrEmpty(AcertoEstoque.Lote) && (AcertoEstoque.DataFabricacao.HasValue || AcertoEstoque.DataValidade.HasValue))
                {
                    TAB_ProdutosLotesDetalhes detalhes = RetornaLotesDetalhes(AcertoEstoque.CodProdutos, AcertoEstoque.Lote);
                    if (detalhes == null)
                    {
                        detalhes = new TAB_ProdutosLotesDetalhes { CodProdutos = AcertoEstoque.CodProdutos, Lote = AcertoEstoque.Lote };
                        db.TAB_ProdutosLotesDetalhes.Add(detalhes);
                    }
                    else
                        db.Entry(detalhes).State = System.Data.Entity.EntityState.Modified;
                    detalhes.Fabricacao = AcertoEstoque.DataFabricacao;
                    detalhes.Validade = AcertoEstoque.DataValidade;
                }

                if (persisteEntidade)
                    db.SaveChanges();
                return ret;
            }
            finally
            {
                ExecutaTransacao = executaTransacao;
            }
        }

        /// <summary>
        /// The details of the product's lot (TAB_ProdutosLotesDetalhes), or null.
        /// </summary>
        public TAB_ProdutosLotesDetalhes RetornaLotesDetalhes(int codProdutos, string lote)
        {
            return db.TAB_ProdutosLotesDetalhes.FirstOrDefault(d => d.CodProdutos == codProdutos && d.Lote == lote);
        }
    }
}
