/*
 * Shared Dooca helpers: TrataErro always throws an Exception with a cleaned message, and
 * AjustaProduto gives a product that is not marked Excluir and has no variants one default
 * variant.
 */
using System;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos
{
    class DoocaCommerceHelper
    {
        public static void TrataErro(Exception exception)
        {
            TrataErro(exception.Message);
        }

        public static void TrataErro(string exception)
        {
            // Example: "[{a:1}],[b]" becomes "Erro: a:1,\nb" because a newline is added after each
            // "]," and then brackets and braces are removed.
            throw new Exception(string.Format("Erro: {0}", exception.Replace("],", "],\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim()));
        }

        public static void AjustaProduto(Entidades.Produto produto)
        {
            if (!produto.Excluir)
            {
                if (produto.Variantes.Count() == 0)
                {
                    // The variant code is the product code plus "-0" (product 15 gives "15-0"),
                    // and negative stock becomes 0.
                    produto.Variantes.Add(new Entidades.ProdutoVariante()
                    {
                        Cod = produto.Cod.ToString() + "-0",
                        QuantidadeEstoque = produto.QuantidadeEstoque <= 0 ? 0 : produto.QuantidadeEstoque,
                        CodigoVarianteIntegracao = string.Empty,
                        Ativo = produto.Ativo,
                        CodProdutosEcommerceVariantes = 0,
                        Excluir = false
                    });

                    produto.QuantidadeVariantes = 1;
                }
            }
        }
    }
}
