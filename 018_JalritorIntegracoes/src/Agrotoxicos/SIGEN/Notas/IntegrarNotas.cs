/*
 * Sends agrochemical invoice items to SIGEN and reports one result per item. EnviarNotas logs in
 * once through Login.GetSessionID and reuses that session for every request. It then merges each
 * invoice's items that share the same identifying fields. For each merged item it cancels it,
 * includes it, or sends nothing. MontaJsonCadastro and MontaJsonCancelamento turn an item into a
 * JSON body, and PostIncluir and PostCancelar post that body with the session header. A failure
 * becomes a reason text on that item's result.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Login.Model;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Notas.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Notas
{
    internal class IntegrarNotas
    {
        /// <summary>
        /// Passed to Login, and read for UrlBase by every post this instance makes.
        /// </summary>
        private ConfiguracoesSIGEN _configuracoesSIGEN;

        internal IntegrarNotas(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        /// <summary>
        /// Results follow the order of the invoices and, within an invoice, the order in which each
        /// group first appears. An invoice with no items adds nothing.
        /// </summary>
        internal List<NotaRetorno> EnviarNotas(List<Integracoes.Agrotoxicos.Entidades.Nota> notas)
        {
            List<NotaRetorno> notasRetorno = new List<NotaRetorno>();

            // The login runs once, before the loop, even when notas is empty. If it fails, the
            // error goes to TrataErro with true, and the returned LoginResponse, which may have
            // null fields, is still used for every header below.
            LoginResponse loginResponse = new Login.Login(_configuracoesSIGEN).GetSessionID(Origem.IntegrarNota);

            //Dessa forma, quando a nota fiscal tem CST totalmente isento, como a nota não gera item, será possível o sistema integrar a nota.
            foreach (Integracoes.Agrotoxicos.Entidades.Nota nota in notas)
            {
                // Items that are equal in all eleven key fields collapse into one item, with their
                // quantities summed and QuantidadeJaCalculada set. For example, two lines of
                // product 10, lot A, with quantities 3 and 4 become one item with Quantidade 7,
                // while a line with lot B stays separate. Fields outside the key are not copied to
                // the merged item.
                List<Integracoes.Agrotoxicos.Entidades.NotaItem> notaItens = nota.NotaItens.GroupBy(it =>
                                                                   new
                                                                   {
                                                                       it.Integrado,
                                                                       it.IDIntegracao,
                                                                       it.CodNotas,
                                                                       it.NumeroReceituario,
                                                                       it.CodProdutos,
                                                                       it.NumeroLote,
                                                                       it.CodigoIntegracaoProduto,
                                                                       it.CodigoIntegracaoUnidadeMedida,
                                                                       it.NaoConverterQuantidadeEmbalagem,
                                                                       it.ConversorUnidadeVolumeEmbalagem,
                                                                       it.VolumeEmbalagem
                                                                   })
                                                                   .Select(groupResult =>
                                                                       new Integracoes.Agrotoxicos.Entidades.NotaItem
                                                                       {
                                                                           Integrado = groupResult.Key.Integrado,
                                                                           IDIntegracao = groupResult.Key.IDIntegracao,
                                                                           CodNotas = groupResult.Key.CodNotas,
                                                                           NumeroReceituario = groupResult.Key.NumeroReceituario,
                                                                           CodProdutos = groupResult.Key.CodProdutos,
                                                                           NumeroLote = groupResult.Key.NumeroLote,
                                                                           CodigoIntegracaoProduto = groupResult.Key.CodigoIntegracaoProduto,
                                                                           CodigoIntegracaoUnidadeMedida = groupResult.Key.CodigoIntegracaoUnidadeMedida,
                                                                           NaoConverterQuantidadeEmbalagem = groupResult.Key.NaoConverterQuantidadeEmbalagem,
                                                                           ConversorUnidadeVolumeEmbalagem = groupResult.Key.ConversorUnidadeVolumeEmbalagem,
                                                                           VolumeEmbalagem = groupResult.Key.VolumeEmbalagem,
                                                                           QuantidadeJaCalculada = true,
                                                                           Quantidade = groupResult.Sum(x => x.Quantidade)
                                                                       }).ToList();

                //InsereNotasProdutos trata o caso de nota informar uma CST isenta e não gerar um item na nota fiscal
                //Dessa forma é possível o programa tentar inserir a nota SIGEN
                foreach (Integracoes.Agrotoxicos.Entidades.NotaItem item in notaItens)
                {
                    // These values are reset for each item, so one item's id or failure never
                    // carries into the next result.
                    bool integradoCancelamento = false;
                    string motivo = "";
                    int idIntegracao = 0;
                    string json = "";

                    try
                    {
                        // There are three cases. An integrated item of a cancelled invoice is
                        // cancelled, and an item not yet integrated is included. An integrated
                        // item of an invoice that is not cancelled sends nothing and is reported
                        // as integrated with IDIntegracao 0.
                        if (item.Integrado && nota.Cancelada == true)
                        {
                            // This flag is set before the post, so a failed cancellation is still
                            // reported with IntegradoCancelamento true, together with a non-empty
                            // Motivo and Integrado false.
                            integradoCancelamento = true;
                            json = MontaJsonCancelamento(item);
                            PostCancelar(json, loginResponse);
                        }
                        else if (item.Integrado == false)
                        {
                            json = MontaJsonCadastro(item, nota);
                            NotaIncluirResponse notasIncluir = PostIncluir(json, loginResponse);
                            // A null deserialized reply is turned into an exception, so the
                            // general catch records it as the reason.
                            if (notasIncluir == null)
                                throw new Exception("Não foi possível integrar a nota.");

                            // Codigo is reported back as IDIntegracao, and MontaJsonCancelamento
                            // later sends an item's IDIntegracao as the id to cancel.
                            idIntegracao = notasIncluir.Codigo;
                        }
                    }
                    catch (RegraDeNegocioException ex)
                    {
                        // Unlike the login path, these catches pass false and keep the text that
                        // TrataErro returns as the item's reason.
                        motivo = SIGENHelper.TrataErro(ex.Message, Origem.IntegrarNota, false);
                    }
                    catch (WebException exw)
                    {
                        motivo = SIGENHelper.TrataErro(exw, Origem.IntegrarNota, false);
                    }
                    catch (Exception ex)
                    {
                        motivo = SIGENHelper.TrataErro(ex.Message, Origem.IntegrarNota, false);
                    }
                    finally
                    {
                        //TÍTULO "Lançamento não identificado - Código: 703", "Motivo (ERRO ORIGINAL): Esta movimentação já foi lançada no sistema - verifique a movimentação da nota fiscal ID: 54870634"
                        if (motivo.Contains("Esta movimentação já foi lançada no sistema - verifique a movimentação da nota fiscal ID"))
                            motivo = "";

                        // This code runs in finally, so each merged item yields one NotaRetorno
                        // whether it was sent, skipped or failed. Because the already-recorded
                        // reason was cleared just above, such a duplicate counts as integrated,
                        // but with IDIntegracao 0 since no code came back.
                        NotaRetorno notaRetorno = new NotaRetorno();
                        notaRetorno.CodNotas = item.CodNotas;
                        notaRetorno.CodProdutos = item.CodProdutos;
                        notaRetorno.Lote = item.NumeroLote;
                        notaRetorno.IDIntegracao = idIntegracao;
                        // Success depends only on an empty reason, so any text left in motivo
                        // marks the item as not integrated.
                        notaRetorno.Integrado = motivo == "";
                        notaRetorno.IntegradoCancelamento = integradoCancelamento;
                        notaRetorno.Motivo = motivo;
                        notasRetorno.Add(notaRetorno);
                    }
                }
            }

            return notasRetorno;
        }

        //Fluxo diferente do Sigef, pois quando a nota tem CST isenta, não gera item e a nota mesmo assim será enviada para o Sigen
        private string MontaJsonCadastro(Integracoes.Agrotoxicos.Entidades.NotaItem item, Integracoes.Agrotoxicos.Entidades.Nota nota)
        {
            // Fills NotaIncluir from invoice-level data (registration, direction, client document,
            // city and date) and item-level data (product, unit, lot and summed quantity).
            NotaIncluir notaDados = new NotaIncluir();

            notaDados.nrRegistro = ConversorHelper.Int(nota.RegistroHashEmpresa);
            // An outgoing invoice sends S and an incoming one sends E. The same OperacaoSaida flag
            // later decides whether the series, number and prescription are sent.
            notaDados.flOperacao = nota.OperacaoSaida ? "S" : "E";

            notaDados.nrDocumento = nota.CPFCNPJCliente;
            notaDados.cdMunicipio = nota.CodCidadeIBGECliente;
            notaDados.dtOperacao = nota.DataEmissao;
            notaDados.cdAgrotoxico = item.CodigoIntegracaoProduto;
            notaDados.cdAgrotoxicoMedida = item.CodigoIntegracaoUnidadeMedida;
            notaDados.nrLote = item.NumeroLote;
            notaDados.qtMovimentada = item.Quantidade;

            // Maps the operation type to the SIGEN code: purchases become CO, sales VE, transfer
            // TR, own consumption US and returns DE. Any other type sends an empty code.
            switch (nota.TipoOperacao)
            {
                case TipoOperacao.CompraMercadorias:
                case TipoOperacao.CompraEntregaFutura:
                case TipoOperacao.RemessaCompraFutura:
                    notaDados.csTipoOperacao = "CO";
                    break;
                case TipoOperacao.VendaMercadorias:
                case TipoOperacao.VendaEntregaFutura:
                case TipoOperacao.RemessaEntregaFutura:
                    notaDados.csTipoOperacao = "VE";
                    break;
                case TipoOperacao.Transferencia:
                    notaDados.csTipoOperacao = "TR";
                    break;
                case TipoOperacao.ConsumoProprio:
                    notaDados.csTipoOperacao = "US";
                    break;
                case TipoOperacao.DevolucaoNotaOrigem:
                case TipoOperacao.DevolucaoRemessaEntregaFutura:
                case TipoOperacao.DevolucaoCompraVendaEntregaFutura:
                    notaDados.csTipoOperacao = "DE";
                    break;
                case TipoOperacao.Bonificacao: // Essa TipoOperação não é aceita pelo Sigen
                    // A bonus is sent as a sale when outgoing and as a purchase when incoming, so
                    // a bonus on an output invoice goes as VE.
                    if (nota.OperacaoSaida)
                        notaDados.csTipoOperacao = "VE";
                    else
                        notaDados.csTipoOperacao = "CO";

                    break;
                default:
                    notaDados.csTipoOperacao = "";
                    break;
            }

            //foi identificado que o consumo próprio dependendo da situação dos produtos pode não enviar a nota fiscal, doc encaminhado por e-mail
            if (nota.OperacaoSaida == false || (nota.OperacaoSaida && notaDados.csTipoOperacao != "US"))
            {
                // The series and number are left out only for outgoing US movements. Every
                // incoming movement and every other outgoing code carries them, so outgoing
                // ConsumoProprio sends neither while outgoing Transferencia sends both.
                notaDados.dsSerieNotaFiscal = nota.SerieNF;
                notaDados.nrNotaFiscal = nota.NumeroNF;
            }

            if (nota.OperacaoSaida == true && (notaDados.csTipoOperacao != "TR" &&
                                   notaDados.csTipoOperacao != "DE" &&
                                   notaDados.csTipoOperacao != "CE"))
            {
                // The prescription number goes only with outgoing movements whose code is not TR,
                // DE or CE, and never with incoming ones. So outgoing VendaMercadorias and
                // ConsumoProprio send it, while outgoing DevolucaoNotaOrigem does not.
                notaDados.nrReceituario = item.NumeroReceituario;
            }

            return JsonHelper.SerializeObject(notaDados);
        }

        private string MontaJsonCancelamento(Integracoes.Agrotoxicos.Entidades.NotaItem item)
        {
            NotaCancelar notaDados = new NotaCancelar();

            notaDados.TpCancelamento = "I";
            notaDados.IdAgrotoxicoMovimentacaoCancelar = (int)item.IDIntegracao;

            return JsonHelper.SerializeObject(notaDados);
        }

        private NotaIncluirResponse PostIncluir(string json, LoginResponse loginResponse)
        {
            string endPoint = $"/AgrotoxicoMovimentacao/Incluir";

            // The session from the single login goes into the request header. Cookies are turned
            // off and the timeout is set to 120.
            ParameterHeader header = SIGENHelper.RetornaParameterHeader(loginResponse);

            string resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, endPoint, "")
                                    .asUseCookies(false)
                                    .asParameterHeader(header)
                                    .asTimeOut(120)
                                    .PostJsonAsync(json);

            // A null result here is rejected by EnviarNotas as a failed inclusion.
            return JsonHelper.DeserializeObject<NotaIncluirResponse>(resultado);
        }

        private void PostCancelar(string json, LoginResponse loginResponse)
        {
            string endPoint = $"/AgrotoxicoMovimentacao/Cancelar";

            ParameterHeader header = SIGENHelper.RetornaParameterHeader(loginResponse);

            // The response text is not read, so only an exception from this call marks a
            // cancellation as failed.
            string resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, endPoint, "")
                                    .asUseCookies(false)
                                    .asParameterHeader(header)
                                    .asTimeOut(120)
                                    .PostJsonAsync(json);
        }
    }
}
