using Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao
{
    /// <summary>
    /// Discount checks against the maximum percentage allowed by an approval code.
    /// </summary>
    public static class SenhasLiberacao
    {
        /// <summary>
        /// Busca os produtos um a um e valida o percentual máximo de desconto da senha de liberação.
        /// Caso o produto tenha desconto maior que o permitido na senha de liberação, o retorno será inválido com a mensagem de erro.
        /// Caso o desconto seja válido, o retorno do método será valido com a lista de produtos que excedem o limite de desconto da 
        /// senha de liberação, para poder ser utilizado e mostrar os descontos como informativo.
        /// </summary>
        /// <param name="percentualDescontoMaximoSenhaLiberacao">Desconto máximo da senha de liberação</param>
        /// <param name="produtosLiberacao">Lista de produtos para verificar o percentual de desconto do produto</param>
        /// <returns></returns>
        public static PercentualDescontoMaximoRetorno ValidarPercentualDescontoMaximoSenhaLiberacao(decimal percentualDescontoMaximoSenhaLiberacao,
                                                                                                     List<ProdutoLiberacao> produtosLiberacao)
        {
            var retorno = new PercentualDescontoMaximoRetorno();

            // With no products or a zero maximum, the result is valid and lists nothing. A zero
            // maximum skips the check rather than forbidding any discount.
            if (produtosLiberacao.Count == 0 || percentualDescontoMaximoSenhaLiberacao == 0)
                return retorno;

            // Each input item gets PercentualDescontoProduto written back, including items within
            // the limit. Zero or negative PrecoTabela gives a 0% discount, so that item never
            // exceeds the limit.
            foreach (ProdutoLiberacao produtoLiberacao in produtosLiberacao)
            {
                //Cálculo para encontrar o percentual do desconto do produto com base no preço de tabela e preço de venda
                produtoLiberacao.PercentualDescontoProduto = produtoLiberacao.PrecoTabela > (decimal)0
                                                                 ? Evvavex.Util.ConversorHelper.Round((produtoLiberacao.PrecoTabela - (produtoLiberacao.PrecoVenda + (decimal)0.01)) / produtoLiberacao.PrecoTabela * (decimal)100, 2)
                                                                 : (decimal)0;
                // One cent is added to the sale price before the percentage is taken. For example,
                // table 100 and sale 90 give (100 - 90.01) / 100 * 100 = 9.99%. Both sides are
                // rounded to 2 places, and a discount equal to the maximum passes.
                if (produtoLiberacao.PercentualDescontoProduto <= Evvavex.Util.ConversorHelper.Round(percentualDescontoMaximoSenhaLiberacao, 2)) continue;

                // The returned list holds the same instances as the input list.
                retorno.ProdutosLiberacao.Add(produtoLiberacao);
            }

            // With no product over the limit, MensagemErro stays empty, so Valido is true.
            if (retorno.ProdutosLiberacao.Count == 0) return retorno;
            
            //String para mensagem de retorno da regra
            var mensagem = new StringBuilder();
            mensagem.AppendLine("Erro: Valor de desconto é superior ao permitido para a senha de liberação informada.");
            // Product codes are listed in input order and repeat if a product appears more than
            // once.
            mensagem.AppendLine("Produto(s) [" + string.Join(", ", retorno.ProdutosLiberacao.Select(x => x.CodProdutos)) + "]");
            mensagem.AppendLine("Desconto Máximo Senha Liberação(%): " + Evvavex.Util.FormatHelper.Valor(percentualDescontoMaximoSenhaLiberacao, 2, 2));

            retorno.MensagemErro = mensagem.ToString();

            return retorno;

        }
    }
}
