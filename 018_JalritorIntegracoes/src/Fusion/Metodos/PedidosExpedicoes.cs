/*
 * Sends a batch of order/load pairs to the Fusion web service as one JSON document.
 * MontaJsonPedidosExpedicoes maps the domain entities onto the Model payload types, and Adicionar
 * sends the result with saveCarga. Adicionar picks the endpoint from TipoAmbiente and treats a
 * response without "success" as an error. Failures of either kind go to FusionHelper.TratarErro,
 * and the items are flagged as integrated only when no exception occurred.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using Jalritor.Integracoes.Fusion;
using Jalritor.Integracoes.Fusion.Entidades;
using Jalritor.Integracoes.Fusion.Metodos;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;

namespace Jalritor.Integracoes.Fusion.Metodos
{
    class PedidosExpedicoes
    {
        #region "Propriedades"

        /// <summary>
        /// Supplies the Login, Senha and TipoAmbiente used for each saveCarga call.
        /// </summary>
        private Configuracao _configuracao { get; set; }

        #endregion "Propriedades"

        #region "Construtor"

        public PedidosExpedicoes(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }

        #endregion "Construtor"

        #region "Métodos"
        /// <summary>
        /// JSON is built before any network setup, so a mapping exception, such as a null
        /// Observacoes, lands in the generic catch and nothing is sent. On any failure the
        /// IntegradaFusion flags keep the values they already had.
        /// </summary>
        public void Adicionar(List<PedidoExpedicao> pedidosExpedicoes)
        {
            try
            {
                string json = MontaJsonPedidosExpedicoes(pedidosExpedicoes);
                // ServicePointManager applies to the whole process, so this setting also affects
                // other connections opened through it.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                string resultado = string.Empty;

                // 2 selects the homologation proxy and 1 the production proxy. For any other value
                // no request is made and resultado stays empty.
                if (_configuracao.TipoAmbiente == 2)//Homologacao
                {
                    var ws = new FusionHomologacao.FusiontrakWSService();
                    ws.RequestEncoding = Encoding.UTF8;
                    resultado = ws.saveCarga(_configuracao.Login, _configuracao.Senha, json);
                }
                else if (_configuracao.TipoAmbiente == 1)//Producao
                {
                    var ws = new FusiontrakWSService();
                    ws.RequestEncoding = Encoding.UTF8;
                    resultado = ws.saveCarga(_configuracao.Login, _configuracao.Senha, json);
                }

                // A blank response passes. Any other response that lacks the substring "success"
                // is thrown with its text as the message, and the generic catch then passes that
                // text to TratarErro. Contains is case-sensitive, so a response holding only
                // "Success" counts as an error.
                if (!string.IsNullOrWhiteSpace(resultado) && !resultado.Contains("success"))
                {
                    throw new Exception(resultado);
                }

                // Reached only when serialization, the call and the response check all succeed,
                // and it marks every item in the batch.
                pedidosExpedicoes.ForEach(x => x.IntegradaFusion = true);
            }
            catch (WebException e)
            {
                // A WebException is handed over whole. Every other exception, including the one
                // thrown above for a failed response, passes only its Message.
                FusionHelper.TratarErro(e);
            }
            catch (Exception ex)
            {
                FusionHelper.TratarErro(ex.Message);
            }
        }

        /// <summary>
        /// The input list must not be null, and none of its Entrega, Carga, Cliente, EntregaEnd or
        /// Observacoes values may be null either.
        /// </summary>
        public string MontaJsonPedidosExpedicoes(List<PedidoExpedicao> pedidosExpedicoes)
        {
            // The payload is a list with exactly one PedidoExpedicao, whose entrega and cargas
            // lists each hold one element per input item in input order. Three input items, for
            // example, give one object with three entregas and three cargas. clientes is never
            // set.
            var pedidoExpedicaos = new List<Model.PedidoExpedicao>()
            {
                new Model.PedidoExpedicao()
                {
                    // Each Entrega maps field by field. Numbers become strings, and dates use
                    // yyyy-MM-dd, with a null date staying null. CodEmpresasPedido fills both
                    // codigo_erp_filial_fat and codigo_erp_filial_digit, and status is a fixed
                    // "4". Emails and phones fill slots 1 to 3 by index, so a customer with two
                    // emails gets email1 and email2 filled and email3 null. The customer's Cod
                    // fills codigo_cliente, and entrega_end_alt is null when CodClientesEnderecos
                    // is 0 or less.
                    entrega = pedidosExpedicoes.Select(pedEx => new Model.Entrega()
                    {
                        pedido_erp = pedEx.Entrega.NumeroPedido.ToString(),
                        nf = pedEx.Entrega.NumeroNota.ToString(),
                        serie = pedEx.Entrega.SerieNota,
                        ent_ou_serv = "Entrega",
                        dt_pedido = pedEx.Entrega.DataPedido?.ToString("yyyy-MM-dd"),
                        carga = pedEx.Entrega.Carga.ToString(),
                        cubagem = pedEx.Entrega.Cubagem,
                        valor = pedEx.Entrega.ValorTotal,
                        peso = pedEx.Entrega.PesoTotalProdutos,
                        codigo_erp_filial_fat = pedEx.Entrega.CodEmpresasPedido.ToString(),
                        codigo_erp_filial_log = pedEx.Entrega.CodEmpresasExpedicao.ToString(),
                        codigo_erp_filial_digit = pedEx.Entrega.CodEmpresasPedido.ToString(),
                        obs = pedEx.Entrega.Observacoes.Replace(@"\", "").Replace(@"""", ""),
                        pedido_orig = pedEx.Entrega.NumeroPedido.ToString(),
                        pedido_cod_rota_erp = pedEx.Entrega.CodRotas.ToString(),
                        pedido_descricao_rota = pedEx.Entrega.Rota,
                        vendedor_erp = pedEx.Entrega.CodFuncionarios.ToString(),
                        dt_list_nf = pedEx.Entrega.DataEmissaoNF?.ToString("yyyy-MM-dd"),
                        cliente = new Model.Cliente()
                        {
                            descr_cliente = pedEx.Entrega.Cliente.NomeFantasia,
                            razao_cliente = pedEx.Entrega.Cliente.RazaoSocial,
                            cnpj_cliente = pedEx.Entrega.Cliente.Cod.ToString(),
                            end_cliente = pedEx.Entrega.Cliente.Endereco,
                            bairro_cliente = pedEx.Entrega.Cliente.Bairro,
                            num_end_cliente = pedEx.Entrega.Cliente.EnderecoNumero,
                            uf_cliente = pedEx.Entrega.Cliente.UF,
                            cidade_cliente = pedEx.Entrega.Cliente.Cidade,
                            cep_cliente = pedEx.Entrega.Cliente.CEP,
                            email1_cliente = pedEx.Entrega.Cliente.Email.Count > 0 ? pedEx.Entrega.Cliente.Email[0] : null,
                            email2_cliente = pedEx.Entrega.Cliente.Email.Count > 1 ? pedEx.Entrega.Cliente.Email[1] : null,
                            email3_cliente = pedEx.Entrega.Cliente.Email.Count > 2 ? pedEx.Entrega.Cliente.Email[2] : null,
                            tel1_cliente = pedEx.Entrega.Cliente.Telefone.Count > 0 ? pedEx.Entrega.Cliente.Telefone[0] : null,
                            tel2_cliente = pedEx.Entrega.Cliente.Telefone.Count > 1 ? pedEx.Entrega.Cliente.Telefone[1] : null,
                            tel3_cliente = pedEx.Entrega.Cliente.Telefone.Count > 2 ? pedEx.Entrega.Cliente.Telefone[2] : null,
                            data_cadastro_cliente = pedEx.Entrega.Cliente.DataCadastro?.ToString("yyyy-MM-dd"),
                            codigo_cliente = pedEx.Entrega.Cliente.Cod.ToString(),
                            ref_entrega = pedEx.Entrega.Cliente.PontoReferencia,
                            filial_padrao = pedEx.Entrega.Cliente.CodEmpresas.ToString(),
                            cliente_cod_rota_erp = pedEx.Entrega.Cliente.CodRotas.ToString(),
                            cliente_descricao_rota = pedEx.Entrega.Cliente.Rota
                        },
                        entrega_end_alt = pedEx.Entrega.EntregaEnd.CodClientesEnderecos <= 0 ? null : new Model.EntregaEnd
                        {
                            uf = pedEx.Entrega.EntregaEnd.UF,
                            cidade = pedEx.Entrega.EntregaEnd.Cidade,
                            bairro = pedEx.Entrega.EntregaEnd.Bairro,
                            end = pedEx.Entrega.EntregaEnd.Endereco,
                            num_end = pedEx.Entrega.EntregaEnd.EnderecoNumero,
                            cep = pedEx.Entrega.EntregaEnd.CEP,
                            ref_entrega = pedEx.Entrega.EntregaEnd.PontoReferencia,
                            cod_end_erp = pedEx.Entrega.EntregaEnd.CodClientesEnderecos.ToString(),
                            cod_cli_erp = pedEx.Entrega.EntregaEnd.CodClientes.ToString()
                        },
                        status = "4"
                    }).ToList(),
                    cargas = pedidosExpedicoes.Select(pedEx => new Model.Carga()
                    {
                        codigo_erp = pedEx.Carga.CodExpedicao.ToString(),
                        dt_saida = pedEx.Carga.DataSaidaExpedicao.HasValue ? pedEx.Carga.DataSaidaExpedicao?.ToString("yyyy-MM-dd") : pedEx.Carga.DataExpedicao?.ToString("yyyy-MM-dd"),
                        codmotorista = "999",
                        codveiculo = "999",
                        destino = "",
                        codfilialsaida = pedEx.Carga.CodEmpresasExpedicao.ToString(),
                        entregas_carga = new List<Model.EntregasCarga>()
                        {
                            new Model.EntregasCarga()
                            {
                                // Each carga gets exactly one entregas_carga entry, which ties the
                                // order number to the load code and the dispatching branch. In the
                                // enclosing carga, dt_saida takes DataSaidaExpedicao when it has a
                                // value and DataExpedicao otherwise, while the driver and vehicle
                                // codes are fixed strings.
                                pedido_erp = pedEx.Carga.NumeroPedido.ToString(),
                                codigo_erp_filial = pedEx.Carga.CodEmpresasExpedicao.ToString(),
                                carga_erp = pedEx.Carga.CodExpedicao.ToString()
                            }
                        }
                    }).ToList()
                }
            };

            // Serialized with Newtonsoft's NullValueHandling.Ignore setting, which leaves out null
            // members such as clientes, an absent entrega_end_alt and empty email slots.
            return JsonHelper.SerializeObject(pedidoExpedicaos, NullValueHandling.Ignore);
        }
        #endregion "Métodos"
    }
}
