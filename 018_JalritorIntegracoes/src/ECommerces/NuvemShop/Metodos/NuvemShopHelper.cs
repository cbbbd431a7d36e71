/*
 * Turns store API error text into exceptions and gives a product without variants one default
 * variant. TrataErro always throws. It parses the text as the JSON Error model and picks the
 * exception type and message from its code, and Imagem relies on this to leave its catch blocks.
 * AjustaProduto changes the given product in place.
 */
using Evvavex.Serialization.Json;
using System;
using System.Linq;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.NuvemShop.Model;

namespace Jalritor.Integracoes.ECommerces.NuvemShop.Metodos
{
    class NuvemShopHelper
    {
        public static void TrataErro(Exception exception)
        {
            // Only the message is passed on; the exception's type and stack are dropped.
            TrataErro(exception.Message);
        }
        public static void TrataErro(string exception)
        {
            Error retorno;
            try
            {
                retorno = JsonHelper.DeserializeObject<Error>(exception);
            }
            catch
            {
                // Text that is not Error JSON, such as a plain exception message, is rethrown
                // unchanged as a plain Exception.
                throw new Exception(exception);
            }

            if (retorno.code == 401)
            {
                // 401 becomes a distinct TokenException type, separate from the plain exceptions
                // below.
                throw new TokenException("O seu token de acesso expirou! Selecione confirmar para atualizar seu token.");
            }
            else if (retorno.code == 422)
            {
                // The whole raw text is kept, with brackets, braces and the literal two-character
                // "/t" removed, then trimmed: {"code":422,"description":"x"} becomes Erro:
                // "code":422,"description":"x".
                string mensagem = string.Format("Erro: {0}",exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim() );
                if (retorno.description == "Variants cannot be repeated")
                    mensagem += "\n Realize a desassociação do produto com o e-commerce e depois associe novamente";

                throw new Exception(mensagem);
            }
            else if (retorno.code > 0)
            {
                // Any other positive code, e.g. 404 with description "Not Found" and message "m",
                // gives "Erro: [404] - Not Found: m.".
                throw new Exception(string.Format("Erro: [{0}] - {1}: {2}.", retorno.code, retorno.description, retorno.message));
            }
            else
            {
                // A code of zero or below gets the same stripping as the 422 case.
                throw new Exception(string.Format("Erro: {0}", exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim() ));
            }
        }


        public static void AjustaProduto(Entidades.Produto produto)
        {
            // Products marked for deletion are left untouched.
            if (!produto.Excluir)
            {
                #region Sem Variação - Inserindo uma = Master
                // Only a product with no variants gets one, a master built from the product's own
                // fields. Product Cod 15 gives Cod "15-0", stock below zero is clamped to 0, and
                // dimensions are converted to int. Empty and zero integration codes mark it as not
                // yet in the store.
                if (produto.Variantes.Count()== 0)
                {
                    produto.Variantes.Add(new ProdutoVariante()

                    {
                        Cod = produto.Cod.ToString()+"-0",
                        NomeProduto = produto.Nome,
                        DescricaoGrade = string.Empty,
                        Linha = string.Empty,
                        Coluna = string.Empty,
                        Ativo = produto.Ativo,
                        QuantidadeEstoque = produto.QuantidadeEstoque <= 0 ? 0 : produto.QuantidadeEstoque,
                        Preco = produto.Preco,
                        PrecoPromocao = produto.PrecoPromocao,
                        CodigoBarra = produto.CodigoBarra,
                        Peso = produto.Peso,
                        Largura = Evvavex.Util.ConversorHelper.Int(produto.Largura),
                        Altura = Evvavex.Util.ConversorHelper.Int(produto.Altura),
                        Comprimento = Evvavex.Util.ConversorHelper.Int(produto.Comprimento),
                        CodigoVarianteIntegracao = string.Empty,
                        CodProdutosEcommerceVariantes = 0,
                        Excluir = false
                    });

                    // The count matches the single variant just added.
                    produto.QuantidadeVariantes = 1;
                }
                #endregion

            }
        }
    }
}
