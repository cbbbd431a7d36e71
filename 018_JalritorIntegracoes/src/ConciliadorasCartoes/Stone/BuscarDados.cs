/*
 * Reads one day's conciliation file from the card-conciliation API and splits it into card sales
 * and payouts. Pagamentos first makes sure access is granted, asking for it once if needed. It
 * then downloads and deserializes the XML file and walks its transaction and payout sections into
 * a ConciliacaoExtratoRetorno. The signed headers are built once in the constructor and reused for
 * every request the instance makes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using Jalritor.Integracoes.ConciliadorasCartoes.Stone.Entidades;
using Jalritor.Integracoes.ConciliadorasCartoes.Stone.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Stone
{
    internal sealed class BuscarDados
    {
        private readonly ConfiguracoesStone _configuracoes;
        private readonly List<ParameterHeader> _parameterHeaders;
        /// <summary>
        /// Access status text that counts as granted; any other value triggers a request for
        /// access.
        /// </summary>
        private const string _statusPermitido = "Allowed";
        internal BuscarDados(ConfiguracoesStone configuracoesStone)
        {
            _configuracoes = configuracoesStone;
            // The random data and its signature are generated once here, so every call on this
            // instance sends the same pair.
            _parameterHeaders = StoneHelper.RetornaParameterHeader(_configuracoes);
        }

        internal ConciliacaoExtratoRetorno Pagamentos(DateTime dataIntegrar)
        {
            ConciliacaoExtratoRetorno conciliacaoExtrato = new ConciliacaoExtratoRetorno();
            try
            {
                // When access is not granted, it is requested with a PUT and checked once more. If
                // access is still not granted, the business exception below is rethrown unchanged
                // by the first catch.
                if (GetStatusAcessoStone().currentAccessStatus != _statusPermitido)
                {
                    PutConcessaoAcesso();
                    if (GetStatusAcessoStone().currentAccessStatus != _statusPermitido)
                        throw new RegraDeNegocioException("Acesso ao arquivo de conciliação negado, necessário aprovação para prosseguir");
                }

                var conciliationsFile = GetExtratoAgendaStone(dataIntegrar);
                foreach (var Transactions in conciliationsFile.FinancialTransactions)
                {
                    TipoOperacao tipoOperacao;
                    // AccountType 1 or 3 maps to debit and 2 or 4 to credit. Any other value skips
                    // the whole transaction, because continue applies to the enclosing foreach.
                    switch (Transactions.AccountType)
                    {
                        case "1":
                        case "3":
                            tipoOperacao = TipoOperacao.Debito;
                            break;
                        case "2":
                        case "4":
                            tipoOperacao = TipoOperacao.Credito;
                            break;
                        default:
                            continue;
                    }
                    // One row per installment; each row carries the parent transaction's
                    // authorization code, acquirer key, sale date and installment count.
                    foreach (var parcelas in Transactions.Installments)
                    {
                        // The sale date is parsed from yyyyMMddHHmmss and cut to the day;
                        // installment number and count are cast to byte.
                        conciliacaoExtrato.TransacoesRetornos.Add(new TransacoesRetorno()
                        {
                            TipoOperacao = tipoOperacao,
                            IdTransacaoCartao = Transactions.IssuerAuthorizationCode,
                            NSUCartao = Transactions.AcquirerTransactionKey,
                            DataVenda = ConversorHelper.Date(Transactions.AuthorizationDateTime, "yyyyMMddHHmmss").Date,
                            Parcela = (byte)parcelas.InstallmentNumber,
                            TotalParcelas = (byte)Transactions.NumberOfInstallments,
                        });
                    }
                }
                // Payout section: each paid installment becomes a PagamentoStone with gross and
                // net amounts parsed with a dot separator and the payment date parsed from
                // yyyyMMdd.
                foreach (var Transactions in conciliationsFile.FinancialTransactionsAccounts)
                {
                    foreach (var parcelaPaga in Transactions.Installments)
                    {
                        // The payout is matched to its payment by PaymentId to get the bank
                        // account. When no payment matches, dadosBancarios is null and the payout
                        // is skipped.
                        Conciliation.FavoredBankAccount1 dadosBancarios = conciliationsFile.Payments.FirstOrDefault(x => x.Id == parcelaPaga.PaymentId)?.FavoredBankAccount;
                        if (dadosBancarios == null)
                            continue;
                        conciliacaoExtrato.PagamentosStone.Add(new PagamentoStone()
                        {
                            NSUPagamento = Transactions.AcquirerTransactionKey,
                            DataPagamento = ConversorHelper.Date(parcelaPaga.PaymentDate, "yyyyMMdd").Date,
                            NumeroParcela = (byte)parcelaPaga.InstallmentNumber,
                            ValorBruto = ConversorHelper.Decimal_SeparadorPonto(parcelaPaga.GrossAmount),
                            ValorLiquido = ConversorHelper.Decimal_SeparadorPonto(parcelaPaga.NetAmount),
                            Banco = dadosBancarios.BankCode.ToString(),
                            Agencia = dadosBancarios.BankBranch,
                            Conta = dadosBancarios.BankAccountNumber.ToString()
                        });
                    }
                }
                return conciliacaoExtrato;
            }
            catch (RegraDeNegocioException)
            {
                throw;
            }
            catch (RequestException requestException)
            {
                StoneHelper.TrataErro(requestException);
            }
            catch (WebException webException)
            {
                StoneHelper.TrataErro(webException);
            }
            catch (Exception exception)
            {
                StoneHelper.TrataErro(exception);
            }
            // Reached only if a TrataErro call returned, which the overloads shown never do.
            return conciliacaoExtrato;
        }


        /// <summary>
        /// Asks for access with an empty PUT body; the reply is ignored, and the caller checks the
        /// status again.
        /// </summary>
        private void PutConcessaoAcesso()
        {
            string parameter = _configuracoes.StoneCode + @"/access-authorization";
            new Comunicacao(_configuracoes.urlBase, parameter, "")
                .asParameterHeader(_parameterHeaders)
                .PutJsonAsync("");
        }

        /// <summary>
        /// Downloads the file for the given day, accepting gzip, and deserializes the XML into
        /// Conciliation. The day goes into the path after StoneCode, formatted yyyyMMdd.
        /// </summary>
        private Conciliation GetExtratoAgendaStone(DateTime data)
        {
            string parameter = $@"{_configuracoes.StoneCode}/conciliation-file/{data:yyyyMMdd}";
            string xmlRetorno = new Comunicacao(_configuracoes.urlBase, parameter, "")
                .asAcceptedEncoding("gzip")
                .asParameterHeader(_parameterHeaders)
                .GetAsync();
            var xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.LoadXml(xmlRetorno);
            return XmlHelper.Deserialize<Conciliation>(xmlDocument);
        }

        /// <summary>
        /// Queries the access status with since set to the current local day as yyyyMMdd.
        /// </summary>
        private StatusResponse GetStatusAcessoStone()
        {
            string parameter = _configuracoes.StoneCode + @"/access-authorization/status";
            var dadosEnviar = new Dictionary<string, object>
            {
                {"since", DateTime.Now.ToString("yyyyMMdd")}
            };
            string jsonRetorno = new Comunicacao(_configuracoes.urlBase, parameter, "")
                .asParameterHeader(_parameterHeaders)
                .GetAsync(dadosEnviar);
            return JsonHelper.DeserializeObject<StatusResponse>(jsonRetorno);
        }
    }

}
