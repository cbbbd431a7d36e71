/*
 * Matches card-reconciliation statement entries to open financial titles and sends the resulting
 * write-offs to a remote API. RealizaRecebimento drives the flow. RetornaFinanceiroTitulos loads
 * candidate titles and keeps only groups whose summed balance fits an entry's net value. Each kept
 * title is then paired with one entry and one registered bank, and Post serializes the batch and
 * sends it with retries. Every database read goes through the context given to the constructor. An
 * empty string means there was nothing to send or the call succeeded; otherwise the API's error
 * text is returned.
 */
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes
{
    internal sealed class ConciliacaoCartoes
    {
        #region Propriedades privadas
        /// <summary>
        /// Database context supplied by the caller; this class only reads from it and never
        /// disposes it.
        /// </summary>
        private DataBaseEntities _db;
        #endregion

        #region Construtores
        public ConciliacaoCartoes(DataBaseEntities db)
        {
            _db = db;
        }
        #endregion

        #region Métodos privados

        internal string RealizaRecebimento(ConciliacaoExtratoRetorno extratosRetorno)
        {
            string retornoErro;
            // Returns before any database query when the statement has no transactions.
            if (!extratosRetorno.TransacoesRetornos.Any()) return string.Empty;
            var extratos = RetornaFinanceiroTitulos(extratosRetorno);
            if (!extratos.Any()) return string.Empty;
            // Each bank's identifiers are built by joining the number and check digit, so agency
            // "1234" with digit "5" becomes "12345". They are matched below with Contains, so
            // statement values only need to be substrings.
            var codBancos = _db.TAB_Bancos.Select(ban => new { ban.Cod, Banco = ban.NumeroBanco.ToString() + ban.DigitoBanco, Agencia = ban.Agencia + ban.DigitoAgencia, Conta = ban.Conta + ban.DigitoConta }).ToList();
            var conciliacao = new List<TitulosConciliacaoCartoes>();
            foreach (var titulo in extratos)
            {
                // Identifiers match without regard to case, through either the transaction id or
                // the NSU; an empty one on the title matches nothing. The installment number and
                // installment count must also match.
                var extrato = extratosRetorno.TransacoesRetornos.Where(x => ((!string.IsNullOrEmpty(titulo.IDTransacaoCartao) && (x.IdTransacaoCartao.ToUpper() == titulo.IDTransacaoCartao.ToUpper() || x.NSUCartao.ToUpper() == titulo.IDTransacaoCartao.ToUpper())) || (!string.IsNullOrEmpty(titulo.NSUCartao) && x.NSUCartao.ToUpper() == titulo.NSUCartao.ToUpper())) && x.Parcela == titulo.ParcelaCartao && x.TotalParcelas == titulo.TotalParcelasCartao).FirstOrDefault();
                // FirstOrDefault on the integer code yields 0 when no registered bank matches.
                // When several banks match, the first one wins.
                var codBanco = codBancos.Where(ban => ban.Banco.Contains(extrato.Banco) && ban.Agencia.Contains(extrato.Agencia) && ban.Conta.Contains(extrato.Conta)).Select(ban => ban.Cod).FirstOrDefault();
                // Titles whose statement bank is not registered are left out of the batch instead
                // of failing it.
                if (codBanco == 0) continue;

                decimal variacaoNegativa = 0;
                // The advance fee is split across titles by their share of the net value. For
                // example, a balance of 50, a net value of 100 and a fee of 4 give a share of 0.5
                // and a negative variation of 2. A null product becomes 0.
                if (extrato.ValorAntecipacao > 0)
                {
                    var percentual = titulo.Saldo / extrato.ValorLiquido;
                    variacaoNegativa = (extrato.ValorAntecipacao * percentual).GetValueOrDefault();
                }

                conciliacao.Add(new TitulosConciliacaoCartoes
                {
                    CodConciliadorasCartoesExtratos = extrato.ConciliadorasCartoesExtratos,
                    CodBancosRecebimento = codBanco,
                    CodFinanceiroTitulos = titulo.Cod,
                    Saldo = titulo.Saldo,
                    DataRecebimento = extrato.DataPagamento ?? DateTime.MinValue,
                    VariacaoNegativa = variacaoNegativa,
                    HistoricoComplementar = "Código Autorização: " + extrato.IdTransacaoCartao
                });
            }

            // Skips the HTTP call when no title could be reconciled.
            if (!conciliacao.Any()) return string.Empty;
            var conciliacaoJson = JsonHelper.SerializeObject(conciliacao);
            retornoErro = Post(conciliacaoJson);
            return retornoErro;
        }

        /// <summary>
        /// Makes one attempt first. If it throws, it retries after waits of 10, 20, 40, 80 and 160
        /// seconds, which is six calls in all. A response whose Objeto contains "Erro: " is
        /// returned as text and is never retried.
        /// </summary>
        private string Post(string json)
        {
            int tempoAIncrementar = 10000; // 10 s
            // The base URL and bearer token come from the first automatic-routine row. Without
            // that row nothing is sent.
            var config = _db.TAB_RotinasAutomaticas.FirstOrDefault();
            if (config == null) throw new Exception("Rotina Automática não configurada.");
            var urlBase = config.UrlComunicacao;
            string tabela = "api/Financeiro/BaixaTitulosConciliacaoCartoes";
            var token = config.TAB_TokenAPI.Token;
            try
            {
                var response = new Comunicacao(urlBase, tabela).asTimeOut(3600).asAuthenticationHeaderBaerer(token).PostJsonAsync(json, null);
                var retorno = JsonHelper.DeserializeObject<RetornoApi>(response);
                // Errors are detected only by the "Erro: " substring in the response object.
                if (retorno != null && retorno.Objeto.ToString().Contains("Erro: "))
                {
                    return retorno.Objeto.ToString();
                }
            }
            catch (Exception ex)
            {
                int tentativa = 1;
                var msgErro = new StringBuilder();
                msgErro.AppendLine($"Tentativa {tentativa} - {ex.Message}");
                if (!string.IsNullOrEmpty(ex?.InnerException?.Message)) msgErro.AppendLine(ex?.InnerException?.Message);

                while (tempoAIncrementar <= 160000)// 160 s
                {
                    // Blocks the calling thread for the whole wait.
                    Task.Delay(tempoAIncrementar).GetAwaiter().GetResult();
                    tentativa++;
                    try
                    {
                        var response = new Comunicacao(urlBase, tabela).asTimeOut(3600).asAuthenticationHeaderBaerer(token).PostJsonAsync(json, null);
                        var retorno = JsonHelper.DeserializeObject<RetornoApi>(response);
                        if (retorno != null && retorno.Objeto.ToString().Contains("Erro: "))
                        {
                            return retorno.Objeto.ToString();
                        }
                        return string.Empty;
                    }
                    catch (Exception ex1)
                    {
                        msgErro.AppendLine($"Tentativa {tentativa} - {ex1.Message}");
                        if (!string.IsNullOrEmpty(ex1?.InnerException?.Message)) msgErro.AppendLine(ex1?.InnerException?.Message);
                    }
                    // Doubling ends the loop once the wait passes 160 seconds.
                    tempoAIncrementar = tempoAIncrementar * 2;
                }
                // After the last retry fails, the exception carries every attempt's message and
                // inner message.
                throw new Exception(msgErro.ToString());
            }

            return string.Empty;
        }

        private List<TitulosConsulta> RetornaFinanceiroTitulos(ConciliacaoExtratoRetorno extratosRetorno)
        {
            // Maps each distinct company CNPJ on the statement to local company codes.
            var cnpjs = extratosRetorno.TransacoesRetornos.Select(x => x.CNPJEmpresa).Distinct().ToList();
            var cnpjEmpresas = _db.TAB_Empresas.Where(emp => cnpjs.Contains(emp.CNPJ)).Select(emp => new { emp.Cod, emp.CNPJ }).ToList();
            // Entries with neither identifier are dropped. Distinct over the projected fields
            // collapses identical entries. Identifiers are upper-cased so comparisons ignore case.
            var filtros = extratosRetorno.TransacoesRetornos.Where(ext => ext.IdTransacaoCartao != "" || ext.NSUCartao != "").Select(ext => new { CodEmpresas = cnpjEmpresas.Where(emp => emp.CNPJ == ext.CNPJEmpresa).Select(emp => emp.Cod).ToList(), ext.DataVenda, IdTransacaoCartao = ext.IdTransacaoCartao.ToUpper(), NSUCartao = ext.NSUCartao.ToUpper(), Parcela = ext.Parcela, TotalParcelas = ext.TotalParcelas, ValorLiquido = ext.ValorLiquido }).Distinct().ToList();

            // Sale dates equal to DateTime.MinValue are left out of the date list, so their
            // filters find no title.
            var filtroDatas = filtros.Where(f => f.DataVenda > DateTime.MinValue).Select(f => f.DataVenda).Distinct().ToList();
            var filtroNSU = filtros.Select(f => f.NSUCartao.ToUpper()).Distinct().ToList();
            var filtroIdTransacao = filtros.Select(f => f.IdTransacaoCartao.ToUpper()).Distinct().ToList();
            var filtroEmpresas = filtros.SelectMany(f => f.CodEmpresas).Distinct().ToList();
            // This single database query narrows titles by company, emission date, identifier and
            // positive balance. The exact pairing per entry happens in memory below.
            var query = _db.TAB_FinanceiroTitulos.Where(tit =>
                filtroEmpresas.Contains(tit.CodEmpresas ?? 0) &&
                filtroDatas.Contains(tit.DataEmissao ?? new DateTime(1900, 1, 1)) &&
                    (filtroNSU.Contains(tit.NSUCartao.ToUpper()) || filtroNSU.Contains(tit.IDTransacaoCartao.ToUpper()) ||
                    filtroIdTransacao.Contains(tit.IDTransacaoCartao.ToUpper())) && ((tit.Valor ?? 0.0000m) - (tit.ValorPago ?? 0.0000m)) > 0)
                .Select(tit => new TitulosConsulta
                {
                    Cod = tit.Cod,
                    Saldo = (tit.Valor ?? 0.0000m) - (tit.ValorPago ?? 0.0000m),
                    CodEmpresas = new List<int> { tit.CodEmpresas ?? 0 },
                    DataEmissao = tit.DataEmissao ?? new DateTime(1900, 1, 1),
                    IDTransacaoCartao = tit.IDTransacaoCartao == null ? "" : tit.IDTransacaoCartao.ToUpper(),
                    NSUCartao = tit.NSUCartao == null ? "" : tit.NSUCartao.ToUpper(),
                    ParcelaCartao = (tit.ParcelaCartao ?? (byte)0) == 0 ? (byte)1 : tit.ParcelaCartao ?? (byte)1,
                    TotalParcelasCartao = (tit.TotalParcelasCartao ?? (byte)0) == 0 ? (byte)1 : tit.TotalParcelasCartao ?? (byte)1
                }).ToList();


            var titulos = new List<TitulosConsulta>();
            foreach (var filtro in filtros)
            {
                // An entry's NSU may match either identifier on the title, but the title's NSU is
                // only compared with the entry's NSU.
                var matchingTitulos = query.Where(x => x.CodEmpresas.Any(cod => filtro.CodEmpresas.Contains(cod)) &&
                                                    x.DataEmissao == filtro.DataVenda &&
                                                    ((filtro.IdTransacaoCartao != "" && x.IDTransacaoCartao.Equals(filtro.IdTransacaoCartao)) ||
                                                     (filtro.NSUCartao != "" && x.IDTransacaoCartao.Equals(filtro.NSUCartao)) ||
                                                     (filtro.NSUCartao != "" && x.NSUCartao.Equals(filtro.NSUCartao))) &&
                                                    x.ParcelaCartao == filtro.Parcela &&
                                                    x.TotalParcelasCartao == filtro.TotalParcelas)
                                        .ToList();

                // The whole matched group is accepted or rejected together, with a tolerance of
                // 0.05. For example, balances of 30.00 and 69.97 sum to 99.97; against a net value
                // of 100.00 the difference is 0.03, so both titles are kept.
                if (Math.Abs(matchingTitulos.Sum(x => x.Saldo) - filtro.ValorLiquido) <= 0.05M)
                {
                    titulos.AddRange(matchingTitulos);
                }
            }

            return titulos;
        }
        #endregion
    }
}
