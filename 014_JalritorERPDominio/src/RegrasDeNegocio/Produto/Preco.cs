namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    using System;
    using System.Data.Entity;
    using System.Linq;
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util.UI.Mensagens.Exception;

    /// <summary>
    /// A product's price per price table (TAB_ProdutosPrecos); each price written is also kept in
    /// the price movements (TAB_ProdutosPrecosMovimentacoes), as the product importer does.
    /// </summary>
    public class Preco
    {
        private readonly DataBaseEntities _db;

        public Preco(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The product's price row in the given table, null when it has none.
        /// </summary>
        public TAB_ProdutosPrecos RetornaPreco(int codProdutos, int codProdutosPrecosTipos)
        {
            return _db.TAB_ProdutosPrecos.Where(p => p.CodProdutos == codProdutos && p.CodProdutosPrecosTipos == codProdutosPrecosTipos).FirstOrDefault();
        }

        /// <summary>
        /// The customer's own price of the product in the given table, null when it has none.
        /// </summary>
        public TAB_ClientesProdutosPrecos RetornaPrecoCliente(int codProdutos, int codProdutosPrecosTipos, int codClientes)
        {
            return _db.TAB_ClientesProdutosPrecos.Where(p => p.CodProdutos == codProdutos && p.CodProdutosPrecosTipos == codProdutosPrecosTipos && p.CodClientes == codClientes).FirstOrDefault();
        }

        /// <summary>
        /// Writes a price: with alterar the row cod, else a new row (refused when the product already
        /// has a price in that table). The price is rounded to casasDecimais places; cost, embedded
        /// freight and company are written only when given. Saves only with persisteEntidade.
        /// </summary>
        public TAB_ProdutosPrecos Gravar(bool alterar, int cod, int codProdutos, int codProdutosPrecosTipos, decimal preco, bool persisteEntidade,
            decimal? custo = null, decimal? valorFreteEmbutido = null, int casasDecimais = 4, int? codEmpresas = null, bool gravarMovimentacao = true)
        {
            TAB_ProdutosPrecos produtoPreco;

            if (alterar)
            {
                produtoPreco = _db.TAB_ProdutosPrecos.Find(cod);
                if (produtoPreco == null)
                    throw new RegraDeNegocioException(String.Format("Preço {0} do produto {1} não encontrado.", codProdutosPrecosTipos, codProdutos));
            }
            else
            {
                if (_db.TAB_ProdutosPrecos.Any(p => p.CodProdutos == codProdutos && p.CodProdutosPrecosTipos == codProdutosPrecosTipos))
                    throw new RegraDeNegocioException(String.Format("Preço {0} já cadastrado no produto {1}.", codProdutosPrecosTipos, codProdutos));

                produtoPreco = new TAB_ProdutosPrecos { CodProdutos = codProdutos, CodProdutosPrecosTipos = codProdutosPrecosTipos };
                _db.TAB_ProdutosPrecos.Add(produtoPreco);
            }

            produtoPreco.Preco = ConversorHelper.Round(preco, casasDecimais);
            if (custo.HasValue)
                produtoPreco.Custo = custo;
            if (valorFreteEmbutido.HasValue)
                produtoPreco.ValorFreteEmbutido = valorFreteEmbutido;
            if (codEmpresas.HasValue)
                produtoPreco.CodEmpresas = codEmpresas.Value;
            produtoPreco.CodUsuarios = _db.SessionUser?.Cod;

            // Callers may run with change detection off: an existing row is marked as changed.
            if (alterar)
                _db.Entry(produtoPreco).State = EntityState.Modified;

            if (gravarMovimentacao)
            {
                _db.TAB_ProdutosPrecosMovimentacoes.Add(new TAB_ProdutosPrecosMovimentacoes
                {
                    CodProdutos = codProdutos,
                    CodProdutosPrecosTipos = codProdutosPrecosTipos,
                    Preco = preco,
                    Custo = produtoPreco.Custo,
                    CodUsuarios = produtoPreco.CodUsuarios,
                    Data = DateTime.Now
                });
            }

            if (persisteEntidade)
                _db.SaveChanges();

            return produtoPreco;
        }

        /// <summary>
        /// Removes every price of the product (all its tables).
        /// </summary>
        public void ExcluirProdutosPrecos(int codProdutos, bool persisteEntidade)
        {
            _db.TAB_ProdutosPrecos.RemoveRange(_db.TAB_ProdutosPrecos.Where(p => p.CodProdutos == codProdutos).ToList());

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
