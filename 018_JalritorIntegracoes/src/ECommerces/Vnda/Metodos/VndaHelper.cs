/*
 * Turns store API error responses into exceptions and pads products that have no variants with a
 * default one. The WebException overload pulls the response body and hands it to the string
 * overload, which parses it as an Error object and throws with its error text or a flattened
 * errors list. AjustaProduto changes the product in place, so variant sync has one variant to
 * send.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Vnda.Model;
using Jalritor.Util;

using Evvavex.Serialization.Json;
using Evvavex.Util;

using System;
using System.IO;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.Vnda.Metodos
{
    internal class VndaHelper
    {
        /// <summary>
        /// Text that does not parse as Error is thrown as is; error wins over errors; when both are
        /// null the method returns normally, so the caller's catch block ends without an exception.
        /// </summary>
        internal static void TratarErro(string exception)
        {
            Error error;

            try
            {
                error = JsonHelper.DeserializeObject<Error>(exception);
            }
            catch
            {
                throw new Exception(exception);
            }

            if (error.error != null)
                throw new Exception(error.error);

            if (error.errors != null)
                throw new Exception(error.errors.ToString().Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Replace(Environment.NewLine, "").Trim());
        }

        internal static void TratarErro(WebException webException)
        {
            // Without a response, only the transport message is available.
            string message = webException.Message;

            if (webException.Response != null)
            {
                // Reading the body lets the string overload parse the API's JSON error instead of
                // the generic message; the reader is disposed afterwards.
                using (var reader = new StreamReader(webException.Response.GetResponseStream()))
                {
                    message = reader.ReadToEnd();
                }
            }

            TratarErro(message);
        }

        internal static void AjustaProduto(Jalritor.Integracoes.ECommerces.Entidades.Produto produto)
        {
            // Only products being kept that have no variants get one: Cod 123 yields a single
            // variant "123-0", negative stock such as -5 becomes 0, and price takes PrecoPromocao
            // when non-zero, else Preco. The empty DescricaoGrade leaves the product name as the
            // variant name.
            if (!produto.Excluir && produto.Variantes.Count() == 0)
            {
                produto.Variantes.Add(new ProdutoVariante
                {
                    Cod = $"{produto.Cod}-0",
                    NomeProduto = produto.Nome,
                    DescricaoGrade = string.Empty,
                    Ativo = produto.Ativo,
                    QuantidadeEstoque = produto.QuantidadeEstoque <= 0 ? 0 : produto.QuantidadeEstoque,
                    Preco = produto.PrecoPromocao == 0 ? produto.Preco : produto.PrecoPromocao,
                    Peso = produto.Peso,
                    Largura = produto.Largura.Int(),
                    Altura = produto.Altura.Int(),
                    Comprimento = produto.Comprimento.Int(),
                    CodigoVarianteIntegracao = string.Empty,
                    CodProdutosEcommerceVariantes = 0,
                    Excluir = false,
                    CodigoBarra = produto.CodigoBarra
                });

                // The count is set to match the single variant just added.
                produto.QuantidadeVariantes = 1;
            }
        }
    }
}
