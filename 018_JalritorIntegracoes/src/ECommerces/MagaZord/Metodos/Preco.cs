/*
 * Sends each variant's sale price, plus a promotional price when there is one, to price table 1 of
 * the store. Integrar filters the variants, and Post builds and sends one price record per call
 * using the Basic authorization header made in the constructor. API errors are turned into
 * exceptions through MagaZordHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Metodos
{

    class Preco
    {
        private string urlComunicacao;
        private string token;
        private List<ParameterHeader> listaParameterHeader;

        public Preco(string urlComunicacao, string token)
        {
            this.urlComunicacao = urlComunicacao;
            this.token = token;

            listaParameterHeader = new List<ParameterHeader>();
            listaParameterHeader.Add(new ParameterHeader
            {
                Name = "Authorization",
                Value = "Basic " + token
            });
        }

        /// <summary>
        /// Only variants with a store code that are not marked for deletion are priced. A
        /// TokenException is rethrown, and any other error stops the loop and is kept in
        /// produto.MensagemErro.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            try
            {
                foreach (var variante in produto.Variantes)
                {
                    if (!string.IsNullOrEmpty(variante.CodigoVarianteIntegracao) && !variante.Excluir)
                        Post(variante);
                }
            }
            catch (TokenException ex)
            {
                throw new TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }
            return produto;
        }

        public void Post(ProdutoVariante variante)
        {
            var listaPrecos = new List<Price>();
            var preco = new Price();
            preco.produto = variante.CodigoVarianteIntegracao;
            preco.tabelaPreco = 1;
            // A zero PrecoPromocao means no promotion, so the normal price is sold with no old
            // price. Otherwise the normal price becomes the old price: Preco 100 with
            // PrecoPromocao 80 sends precoAntigo 100 and precoVenda 80.
            if (variante.PrecoPromocao == 0)
            {
                preco.precoAntigo = 0;
                preco.precoVenda = variante.Preco;
            }
            else
            {
                preco.precoAntigo = variante.Preco;
                preco.precoVenda = variante.PrecoPromocao;
            }

            // The endpoint receives a JSON array, which here holds one record.
            listaPrecos.Add(preco);

            try
            {
                var listaPreco = JsonHelper.SerializeObject(listaPrecos);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var resposta = new Comunicacao(urlComunicacao, "/api/v1/preco", "")
                    .asParameterHeader(listaParameterHeader).PostJsonAsync(listaPreco);

                var response = JsonHelper.DeserializeObject<Response>(resposta);
                if (!response.sucesso)
                    throw new Exception(response.mensagem);
            }
            catch (WebException ex)
            {
                var exceptionText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exceptionText = stream.ReadToEnd(); //Response from server
                    }
                }
                MagaZordHelper.TrataErro(exceptionText);
            }
            catch (Exception ex)
            {
                // This known server message arrives through the sucesso false check rather than a
                // WebException. It is replaced by an instruction to create the price in the store
                // first, and the replacement is thrown directly, skipping TrataErro.
                if (ex.Message.Equals("Não foi encontrado item de tabela de preço para os parâmetros passados."))
                    throw new Exception("Cadastre um preço para o produto na sua loja MagaZord e integre novamente");
                MagaZordHelper.TrataErro(ex);
            }
        }
    }
}
