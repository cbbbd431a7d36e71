/*
 * Turns API error text into exceptions and gives a product without variants a single default
 * variant, for use by the other MagaZord method classes.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using System;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{
    class MagaZordHelper
    {
        public static void TrataErro(Exception exception)
        {
            TrataErro(exception.Message);
        }

        /// <summary>
        /// Always throws. Text that deserializes as Error yields its message plus the errors list,
        /// so message "Falha" with errors a and b gives "Falha. Motivo: a|b". Text that fails to
        /// deserialize is thrown unchanged.
        /// </summary>
        public static void TrataErro(string exception)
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

            if (error?.errors?.Length > 0)
                throw new Exception($"{error.message}. Motivo: {string.Join("|", error.errors)}");
            throw new Exception(error?.message ?? "");
        }

        public static void AjustaProduto(Entidades.Produto produto)
        {
            if (!produto.Excluir)
            {
                if (produto.Variantes.Count() == 0)
                {
                    // The default variant gets Cod "{Cod}-0" (42 gives "42-0"), stock clamped at
                    // zero and an empty store code, so Estoque and Preco skip it until a code is
                    // assigned.
                    produto.Variantes.Add(new ProdutoVariante
                    {
                        Cod = $"{produto.Cod.ToString()}-0",
                        NomeProduto = "",
                        QuantidadeEstoque = produto.QuantidadeEstoque <= 0 ? 0 : produto.QuantidadeEstoque,
                        CodigoVarianteIntegracao = string.Empty,
                        Ativo = produto.Ativo,
                        CodProdutosEcommerceVariantes = 0,
                        Excluir = false,
                        CodigoBarra = produto.CodigoBarra,
                    });
                    produto.QuantidadeVariantes = 1;
                }
            }
        }
    }
}
