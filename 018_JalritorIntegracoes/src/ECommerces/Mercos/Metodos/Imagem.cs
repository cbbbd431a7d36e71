/*
 * Sends a product's new images to the Mercos imagens_produto endpoint, one POST per image, and
 * records the id returned for each. Integrar walks the images and calls Cadastrar only for those
 * with no id yet that aren't marked for deletion. Cadastrar checks the size, builds the JSON with
 * MontaJsonImagem and posts it through MercosHelper, which retries on throttling.
 * MercosHelper.TratarErro turns failures into exceptions, and Integrar catches them per image, so
 * one bad image only sets its own MensagemErro and the loop goes on.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class Imagem
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        private List<ParameterHeader> _parameterHeader = new List<ParameterHeader>();

        public Imagem(ECommerceConfiguracao eCommerceConfiguracao, List<ParameterHeader> parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (var imagem in produto.Imagens)
            {
                try
                {
                    // An id of 0 means the image hasn't been created remotely yet. Images that
                    // already have an id are skipped, so running Integrar again doesn't post them
                    // a second time.
                    if (imagem.CodigoEcommerceIntegracao == 0 && !imagem.Excluir)
                        Cadastrar(imagem, ConversorHelper.Int(produto.CodigoProdutoIntegracao));
                }
                catch (Exception e)
                {
                    imagem.MensagemErro = e.Message;
                }
            }
            return produto;
        }

        private void Cadastrar(ProdutoImagem imagem, int codigoProdutoIntegracao)
        {
            try
            {
                // The size is checked before anything is sent. A Base64 image over 1.5 MB throws
                // here, and the catch below turns that text into the image's error message.
                if (ImagemHelper.RetornaMegaBytesImagemBase64(imagem.Base64) > new decimal(1.5)) throw new Exception("É permitido enviar imagens para a Mercos de no máximo 1,5MB de tamanho");
                var json = MontaJsonImagem(imagem, codigoProdutoIntegracao);
                var result = Post(json);
                imagem.CodigoEcommerceIntegracao = ConversorHelper.Int(result);
            }
            catch (System.Net.WebException ex)
            {
                MercosHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                MercosHelper.TratarErro(ex.Message);
            }
        }

        private string MontaJsonImagem(ProdutoImagem imagem, int codigoProdutoIntegracao)
        {
            var requestImagem = new Model.ImagemRequest
            {
                produto_id = codigoProdutoIntegracao,
                imagem_base64 = imagem.Base64,
                ordem = ConversorHelper.Int(imagem.Posicao.ToString())
            };           
            return JsonHelper.SerializeObject(requestImagem, NullValueHandling.Ignore);
        }

        private string Post(string json)
        {
            return MercosHelper.Post(_eCommerceConfiguracao.WebService, "api/v1/imagens_produto", _parameterHeader, json);
        }
    }
}
