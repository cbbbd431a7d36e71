/*
 * Sends a product's optional items (pizza flavors, crusts, doughs, borders and add-ons) to the
 * AnotaMeuPedido web service and reads them back. Integrar turns each ProdutoOpcionais into its
 * own option group holding one item and posts the batch to "/salvarOpcional". RetornaOpcionais
 * looks up a product's options through "/consultarProdutosOpcionais". When the configured system
 * is _ERP360, add-ons use a hyphenated "CodProdutoOpcional-CodItemOpcional" code. Integrar writes
 * that code back onto the input list, and RetornaOpcionais only returns items whose first code has
 * that shape.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using static Jalritor.Integracoes.ECommercesConversorEntidades.Enumerados;
using Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Metodos
{
    class ProdutoOpcional
    {
        ECommerceDeliveryConfiguracao _configuracao;

        public ProdutoOpcional(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        #region Metodos Publicos

        /// <summary>
        /// The input list is changed in place: on success under _ERP360, every entry gets its
        /// CodigoProdutoOpcionalIntegracao set, whatever its TipoOpcional.
        /// </summary>
        public void Integrar(List<ProdutoOpcionais> produtosOpcionais)
        {
            try
            {
                string json = MontaJsonCadastrarAtualizarProdutoOpcional(produtosOpcionais);

                ProdutoResponse resultado = PostSalvarOpcional(json);

                if (!resultado.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", resultado.erros));

                // This runs only after the service reports success, so a failed save leaves the
                // stored codes unchanged. It writes back the same hyphenated form the Adicional
                // branch sends.
                if (_configuracao.SistemaIntegracao == SistemaIntegracao._ERP360)
                {
                    foreach (var produtoOpcional in produtosOpcionais)
                    {
                        produtoOpcional.CodigoProdutoOpcionalIntegracao = $"{produtoOpcional.CodProdutoOpcional}-{produtoOpcional.CodItemOpcional}";
                    }
                }
            }
            catch (WebException exWeb)
            {
                AnotaMeuPedidoHelper.TrataErro(exWeb);
            }
            catch (RegraDeNegocioException exReq)
            {
                AnotaMeuPedidoHelper.TrataErro(exReq);
            }
        }

        /// <summary>
        /// Returns an empty list when the reply has no dados, when the check on the first item's
        /// code fails, or when an error is passed to TrataErro.
        /// </summary>
        public List<ProdutoOpcionalIntegrado> RetornaOpcionais(string codigoSincronizacaoProduto)
        {
            List<ProdutoOpcionalIntegrado> produtoOpcIntegrado = new List<ProdutoOpcionalIntegrado>();

            try
            {
                string json = MontaJsonConsultarProdutoOpcionais(codigoSincronizacaoProduto);

                var consultaProdutoOpcionais = PostConsultarProdutosOpcionais(json);

                if (!consultaProdutoOpcionais.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", consultaProdutoOpcionais.erros));

                if (consultaProdutoOpcionais.dados?.Count > 0)
                {
                    string codProdutoOpcional = string.Empty;
                    // Only the first option group in the reply is examined, and only its first
                    // item is used for the format check.
                    var opcional = consultaProdutoOpcionais.dados.FirstOrDefault().itens.FirstOrDefault();
                    if (opcional != null)
                    {
                        // Taking the second hyphen-separated part of the code, "12-3" yields "3".
                        // A code without a hyphen, such as the underscore form built for
                        // non-_ERP360 items, leaves the string empty.
                        if (opcional.cod_sinc.Contains("-"))
                            codProdutoOpcional = opcional.cod_sinc.Split('-')[1];
                    }

                    // Items are mapped only when that second part converts to a number greater
                    // than zero, so the check tells hyphenated codes apart from other formats.
                    if (ConversorHelper.Int(codProdutoOpcional) > 0)
                    {
                        // All items of the first group are mapped, keeping the service's cod_sinc
                        // as the integration code and its descricao as the name.
                        produtoOpcIntegrado = consultaProdutoOpcionais.dados.FirstOrDefault().itens.Select(op => new Entidades.ProdutoOpcionalIntegrado
                        {
                            CodigoProdutoOpcionalIntegracao = op.cod_sinc,
                            Nome = op.descricao
                        }).ToList();
                    }
                }
            }
            catch (WebException exWeb)
            {
                AnotaMeuPedidoHelper.TrataErro(exWeb);
            }
            catch (RegraDeNegocioException exReq)
            {
                AnotaMeuPedidoHelper.TrataErro(exReq);
            }

            return produtoOpcIntegrado;
        }

        #endregion

        #region Metodos Privados

        /// <summary>
        /// Each input entry becomes its own dados group with exactly one item, so several flavors
        /// of one product produce several groups that differ only in their item.
        /// </summary>
        private string MontaJsonCadastrarAtualizarProdutoOpcional(List<Entidades.ProdutoOpcionais> produtosOpcionais)
        {
            SalvarProdutoOpcionalRequest request = new SalvarProdutoOpcionalRequest();

            ItensProdutoOpcional itens;
            SalvarDadosProdutoOpcionalRequest dados;
            string tipo = string.Empty;
            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            foreach (var produtoOpcional in produtosOpcionais)
            {
                itens = new ItensProdutoOpcional();
                dados = new SalvarDadosProdutoOpcionalRequest();
                // tipo is the TipoOpcional's numeric id as text, used as a prefix in the codes and
                // as the item order.
                tipo = EnumHelper.RetornaIdDoEnumerado<TipoOpcional>(produtoOpcional.TipoOpcional).ToString();
                // With an enum id of 2 and CodProduto 15, the group code becomes "215", tying the
                // group to both the option type and the product.
                dados.cod_sinc = tipo + produtoOpcional.CodProduto;
                dados.prod_cod_sinc = produtoOpcional.CodProduto.ToString();
                dados.cor_texto = "#000000";
                dados.cor_fundo = "#d9d9d9";
                dados.selecao_inversa = "false";
                dados.calculo_rateio = "0";
                dados.qtd_max = "0";
                dados.multi_qtd = "0";

                // Default item code: the type prefix, the optional product code, "_" and the item
                // code. With id 2, optional product 40 and item 7 this gives "240_7".
                itens.cod_sinc = tipo + produtoOpcional.CodProdutoOpcional.ToString() + "_" + produtoOpcional.CodItemOpcional;
                itens.descricao = produtoOpcional.Nome;
                // Replaces the comma decimal separator with a dot, so a culture-formatted "4,50"
                // is sent as "4.50".
                itens.vlr_adicional = produtoOpcional.ValorUnitario.ToString().Replace(",", ".");
                itens.selecionado = "false";
                itens.obrigatorio = "false";
                itens.dados_adicionais = _configuracao.EnviarTextoProduto ? produtoOpcional.Descricao : string.Empty;
                // Stock is rounded down before conversion, so 3.7 units are sent as 3.
                if (_configuracao.EnviarEstoqueProduto)
                    itens.saldo_estoque = ConversorHelper.Int(Math.Floor(produtoOpcional.EstoqueDisponivel));

                // Types not handled below keep the defaults set above and get no descricao, tipo
                // or ordem.
                switch (produtoOpcional.TipoOpcional)
                {
                    case TipoOpcional.PizzaSaborSalgado:
                    case TipoOpcional.PizzaSaborDoce:
                        // Savory and sweet flavors both use the PizzaSabores id in their group
                        // code, so they fall under the same "Sabores" group for a product. The
                        // flavor limit comes from QuantidadeMaximaSabores.
                        dados.cod_sinc = EnumHelper.RetornaIdDoEnumerado<TipoOpcional>(TipoOpcional.PizzaSabores).ToString() + produtoOpcional.CodProduto.ToString();
                        dados.qtd_max = produtoOpcional.QuantidadeMaximaSabores.ToString();
                        dados.descricao = "Sabores";
                        dados.tipo = "btn-sabores";
                        dados.ordem = "3";
                        itens.ordem = tipo;
                        break;
                    case TipoOpcional.PizzaMassa:
                        dados.descricao = "Massas";
                        dados.tipo = "radio-btn";
                        dados.ordem = "2";
                        // Dough is a single-choice radio group with its item preselected.
                        itens.selecionado = "true";
                        itens.ordem = tipo;
                        break;
                    case TipoOpcional.PizzaBorda:
                        // The border limit comes from QuantidadeMaximaBordas, sent as a checkbox
                        // group.
                        dados.qtd_max = produtoOpcional.QuantidadeMaximaBordas.ToString();
                        dados.descricao = "Bordas";
                        dados.tipo = "checkbox";
                        dados.ordem = "1";
                        itens.ordem = tipo;
                        break;
                    case TipoOpcional.Adicional:
                        if (_configuracao.SistemaIntegracao == SistemaIntegracao._ERP360)
                        {
                            // Reuses a stored integration code if present, otherwise builds the
                            // hyphenated form. The group is named from DescricaoGrupo as a
                            // single-choice, preselected option with no extra charge.
                            itens.cod_sinc = !String.IsNullOrWhiteSpace(produtoOpcional.CodigoProdutoOpcionalIntegracao) ? produtoOpcional.CodigoProdutoOpcionalIntegracao : $"{ produtoOpcional.CodProdutoOpcional}-{ produtoOpcional.CodItemOpcional}";
                            dados.descricao = produtoOpcional.DescricaoGrupo;
                            dados.multi_qtd = "0";
                            dados.qtd_max = "1";
                            dados.tipo = "radio-btn";
                            itens.selecionado = "true";
                            itens.vlr_adicional = "0";
                        }
                        else
                        {
                            // Other systems get a generic multi-quantity checkbox group named
                            // "Adicionais", keeping the underscore item code and the item's price.
                            dados.descricao = "Adicionais";
                            dados.multi_qtd = "1";
                            dados.qtd_max = "0";
                            dados.tipo = "checkbox";
                        }
                        dados.ordem = "0";
                        dados.cor_texto = "#ffffff";
                        dados.cor_fundo = "#38761d";
                        itens.ordem = tipo;
                        break;
                }
                // The item is added only after the switch, so the type-specific changes to
                // cod_sinc, selecionado and vlr_adicional are included.
                dados.itens.Add(itens);
                request.dados.Add(dados);
            }

            return JsonHelper.SerializeObject(request);
        }

        private string MontaJsonConsultarProdutoOpcionais(string codigoSincronizacaoProduto)
        {
            ConsultarProdutoOpcionaisRequest request = new ConsultarProdutoOpcionaisRequest();
            request.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;

            request.pesquisa.cod_sinc = codigoSincronizacaoProduto;

            return JsonHelper.SerializeObject(request);
        }
        #endregion

        #region Requests

        /// <summary>
        /// Deserializes the raw response body into ProdutoResponse, whose sucesso and erros fields
        /// Integrar checks.
        /// </summary>
        private ProdutoResponse PostSalvarOpcional(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/salvarOpcional", "");
            string resultado = comunicacao.PostJsonAsync(json, null);
            return JsonHelper.DeserializeObject<ProdutoResponse>(resultado);
        }

        /// <summary>
        /// Same pattern as the save call, but the reply carries dados groups with itens for
        /// RetornaOpcionais to read.
        /// </summary>
        private ConsultarProdutoOpcionaisResponse PostConsultarProdutosOpcionais(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/consultarProdutosOpcionais", "");
            string resultado = comunicacao.PostJsonAsync(json, null);
            return JsonHelper.DeserializeObject<ConsultarProdutoOpcionaisResponse>(resultado);
        }

        #endregion
    }
}
