/*
 * Turns a return request into a list of MV_Titulos. CarregarRetorno reads TipoRetorno and passes
 * the request to the file reader, the payment intermediary or the bank API. Each source's records
 * are mapped into titles marked with the API layout. When nothing relevant comes back, a warning
 * is shown in the request's UpdatePanel. The intermediary path also stores its API token on this
 * instance, so callers read it after the call.
 */
using Jalritor.Boleto.Cobranca.Retorno.Arquivos;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Integracoes.Bancos;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Boleto.Cobranca.Retorno
{
    public class Retorno
    {
        /// <summary>
        /// Set only by the intermediary path, from the client that ran the query; it stays null
        /// until that path has run.
        /// </summary>
        public string IntermediadorPagamentoTokenAPI { get; set; }

        /// <summary>
        /// Any TipoRetorno value not handled here yields an empty list, not an exception.
        /// </summary>
        public List<MV_Titulos> CarregarRetorno(MV_FiltrosParametros filtrosParametros)
        {
            switch (filtrosParametros.TipoRetorno)
            {
                case TipoRetorno.Arquivo:
                    return new Arquivos.Arquivos().CarregarArquivo(filtrosParametros);

                case TipoRetorno.IntermediadorPagamentos:
                    return CarregarRetornoIntermediadorPagamentos(filtrosParametros);

                case TipoRetorno.API:
                    return CarregarRetornoAPI(filtrosParametros);                    

                default:
                    return new List<MV_Titulos>();
            }
        }

        /// <summary>
        /// Every intermediary record becomes a written-off title. This path returns an empty list
        /// after showing a warning when the query finds nothing.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoIntermediadorPagamentos(MV_FiltrosParametros filtrosParametros)
        {
            List<MV_Titulos> lRetorno = new List<MV_Titulos>();
            MV_Titulos tRetorno;

            Integracoes.IntermediadorPagamento.IntermediadorPagamento intermediadorPagamento = new Integracoes.IntermediadorPagamento.IntermediadorPagamento(filtrosParametros.ConfiguracaoIntermediadorPagamentos);

            var lBoletos = intermediadorPagamento.ConsultarBoleto(filtrosParametros.StatusBoletoIDs, filtrosParametros.FiltrosIntermediadorPagamentos);

            // Copied after the query so the token reflects any state the client set up while
            // querying.
            this.IntermediadorPagamentoTokenAPI = intermediadorPagamento.tokenAPI;

            if (lBoletos.Count > 0) //Significa que tem boleto dentro do filtro solicitado
            {
                foreach (var item in lBoletos)
                {
                    tRetorno = new MV_Titulos()
                    {
                        Baixa = true,
                        TipoRetorno = Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(item.Ocorrencia, true),
                        NossoNumero = item.NossoNumero,
                        ValorTarifa = item.Tarifa,
                        DataPagamentoBoleto = item.DataPagamento,
                        ValorPago = item.ValorRecebido,
                        Valor = item.Valor,
                        IntermediadorPagamentoIDTransacao = item.IDTransacao,
                        Layout = Layout.API
                    };

                    // Applies the retention period as the movement date. For example, a record
                    // registered on the 10th with 2 retention days moves to the 12th. With zero or
                    // negative days, the registration date is used as is.
                    var dtMovimento = item.DataRegistro;

                    if (item.DiasRetencao > 0)
                        dtMovimento = item.DataRegistro.AddDays(item.DiasRetencao);

                    // The same movement date fills credit, tariff, payment and occurrence. Because
                    // the layout is API, DataFiltro returns this date through DataOcorrencia.
                    tRetorno.DataCredito = dtMovimento;
                    tRetorno.DataTarifa = dtMovimento;
                    tRetorno.Cliente = item.Cliente;
                    tRetorno.ValorRecebido = item.ValorRecebido;
                    tRetorno.Juros = item.Juro;
                    tRetorno.Multa = item.Multa;
                    tRetorno.Desconto = item.Desconto;
                    tRetorno.DataPagamento = dtMovimento;
                    tRetorno.DataOcorrencia = dtMovimento;
                    
                    lRetorno.Add(tRetorno);
                }
            }
            else
                new Jalritor.Util.UI.Mensagens.Notification.Notificator().asWarning().notification(@"Não foi encontrado nenhum boleto pago no período informado.", filtrosParametros.UpdatePanel);

            return lRetorno;
        }

        /// <summary>
        /// Maps every bank record to a title, settled or not; only settled records are marked for
        /// write-off.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoAPI(MV_FiltrosParametros filtrosParametros)
        {
            List<MV_Titulos> lRetorno = new List<MV_Titulos>();
            List<Integracoes.Bancos.Entidades.ConsultarBoletoResponse> lBoletos = new List<Integracoes.Bancos.Entidades.ConsultarBoletoResponse>();
            lBoletos = new Integracoes.Bancos.Bancos(filtrosParametros.ConfiguracaoAPI).ConsultarBoleto(filtrosParametros.FiltrosAPI);
            MV_Titulos tRetorno;

            // Warns when no record is settled, including when the list is empty, but processing
            // still goes on for any unsettled records.
            if (lBoletos.Where(x => x.Liquidacao == true).Count() == 0)
                new Jalritor.Util.UI.Mensagens.Notification.Notificator().asWarning().notification(@"Não foram encontrados boletos liquidados para este período.", filtrosParametros.UpdatePanel);

            // Only the mapping loop is wrapped. An exception thrown by the query above propagates
            // unchanged.
            try
            {
                foreach (var item in lBoletos)  // Regra para baixar o Titulo

                {
                    // DataCredito takes the payment date. ValorPago, ValorRecebido and Valor all
                    // take item.Valor, while ValorTitulo takes the record's current value.
                    tRetorno = new MV_Titulos()
                    {
                        Cliente = item.Cliente,
                        Juros = item.Juro,
                        Multa = item.Multa,
                        Desconto = item.Desconto,
                        DataVencimento = item.DataVencimento,
                        DataPagamento = item.DataPagamento,
                        TipoRetorno = item.TipoRetorno,
                        NossoNumero = item.NossoNumero,
                        ValorTarifa = item.Tarifa,
                        DataCredito = item.DataPagamento,
                        DataPagamentoBoleto = item.DataPagamentoBoleto,
                        DataTarifa = item.DataTarifa,
                        ValorPago = item.Valor,
                        ValorTitulo = item.ValorAtual,
                        ValorRecebido = item.Valor,
                        Valor = item.Valor,
                        Layout = Layout.API
                    };

                    // Unsettled records keep Baixa false, so DataFiltro takes the non-write-off
                    // order.
                    if (item.Liquidacao)
                        tRetorno.Baixa = true;

                    lRetorno.Add(tRetorno);
                }
            }
            catch (System.Exception ex)
            {

                // Re-raised as a business-rule exception that keeps the original message and inner
                // exception.
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException(ex.Message, ex);
            }            

            return lRetorno;
        }
    }
}
