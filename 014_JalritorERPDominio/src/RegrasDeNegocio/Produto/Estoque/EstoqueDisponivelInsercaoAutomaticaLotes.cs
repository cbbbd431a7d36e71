/*
 * Splits a requested quantity of a product across its available stock lots for automatic lot
 * filling. RetornaLotesProduto first checks that a nature of operation is given and that it
 * withdraws from some stock type. It then consumes lots in the order RetornaEstoqueDisponivelLotes
 * returns them until the quantity is covered, and fails if the lots run out.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivelInsercaoAutomaticaLotes
    {
        private DataBaseEntities _db;

        public EstoqueDisponivelInsercaoAutomaticaLotes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Retorna lotes do produto
        /// </summary>
        /// <param name="codProdutos">Produto que se está recuperando os dados</param>
        /// <param name="codEmpresas">Empresa que o estoque foi alimentado</param>
        /// <param name="codNaturezaOperacao">Natureza de operação que se está recuperando os dados</param>
        /// <param name="quantidade">Quantidade que será validada</param>
        public List<MV_EstoqueDisponivelLotes> RetornaLotesProduto(int codProdutos, int codEmpresas, int codNaturezaOperacao, decimal quantidade)
        {
            List<MV_EstoqueDisponivelLotes> listaLotes = new List<MV_EstoqueDisponivelLotes>();

            if (codNaturezaOperacao <= 0)
                throw new RegraDeNegocioException(string.Format("Erro ao realizar a inserção automática do Lote do Produto [{0}]. Natureza de operação não foi informada", codProdutos));
            
            var tipoEstoque = new NaturezaOperacao.TipoEstoque(_db);

            if (!tipoEstoque.NaturezaOperacaoBaixaEstoque(codNaturezaOperacao))
                throw new RegraDeNegocioException(string.Format("Erro ao realizar a inserção automática do Lote do Produto [{0}]. Natureza de operação informada não baixa de nenhum tipo de estoque", codProdutos));

            // Lots are consumed greedily in returned order. Example: 10 requested over lots of 4,
            // 5 and 8 takes 4 (6 left) and 5 (1 left), then the third lot with its Quantidade
            // overwritten to 1, giving 4, 5 and 1.
            var lotesAtuais = RetornaEstoqueDisponivelLotes(codProdutos, codEmpresas);
            foreach (var lote in lotesAtuais)
            {
                if (lote.Quantidade <= quantidade)
                {
                    listaLotes.Add(lote);
                    
                    quantidade -= lote.Quantidade;
                }
                else
                {
                    // Overwrites the quantity on the lot object itself, so the returned entry
                    // carries the portion taken rather than the lot's available balance.
                    lote.Quantidade = quantidade;

                    listaLotes.Add(lote);
                    quantidade = 0;
                }

                if (quantidade == 0)
                {
                    break;
                }
            }

            // Reached with a remainder only when every lot was used up without covering the
            // request.
            if (quantidade > 0)
                throw new RegraDeNegocioException(string.Format("Erro ao realizar a inserção automática do Lote do Produto [{0}]. Não existe esta quantidade em lote disponível", codProdutos));

            return listaLotes;
        }
    }
}
