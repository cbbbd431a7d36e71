/*
 * Fetches a checking-account statement from the bank's API one calendar month per request and maps
 * each response to normalized rows. The constructor validates the configuration at once.
 * BuscarExtrato then gets a token, splits the range into months and writes the token, month, year
 * and day bounds into fields that GetExtato reads, so GetExtato depends on that order. Failures
 * are rethrown through SicoobHelper, so callers get either every month's rows or an exception.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ConciliacaoBancaria.Entidades;
using Jalritor.Integracoes.ConciliacaoBancaria.Sicoob.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;

using Token = Jalritor.Integracoes.ConciliacaoBancaria.Sicoob.Model.Token;

namespace Jalritor.Integracoes.ConciliacaoBancaria.Sicoob
{
    public class Sicoob : ConciliacaoBancariaBase
    {
        private readonly ConciliacaoBancariaConfiguracao _conciliacaoBancariaConfiguracao;
        private int _mes, _ano, _diaInicial, _diaFinal;
        private string _token;
        public Sicoob(ConciliacaoBancariaConfiguracao conciliacaoBancariaConfiguracao) : base(conciliacaoBancariaConfiguracao.Certificado)
        {
            _conciliacaoBancariaConfiguracao = conciliacaoBancariaConfiguracao;
            // Changes the TLS setting for the whole process, not only for this instance.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            // Runs before any request, so a configuration missing URLs, ClientId or dates fails at
            // construction.
            ValidarEnvio();
        }

        public override List<ConciliacaoBancariaDadosRetorno> BuscarExtrato()
        {

            List<ConciliacaoBancariaDadosRetorno> listaRetorno = new List<ConciliacaoBancariaDadosRetorno>();
            string jsonRetorno, webResponse;
            try
            {
                jsonRetorno = string.Empty;
                _token = string.Empty;
                // Only production authenticates; in other environments the bearer token is a fixed
                // text.
                if (_conciliacaoBancariaConfiguracao.Ambiente == Enumerados.Ambiente.Producao)
                    _token = PostAuth();
                else
                    _token = "SANDBOX_TOKEN_PLACEHOLDER";
                List<DateTime> lstDatasDoIntervalo = DateHelper.GeraIntervaloDatasLista(DateHelper.TipoDeIntervaloData.Diario, _conciliacaoBancariaConfiguracao.DataInicial, _conciliacaoBancariaConfiguracao.DataFinal);
                List<DateTime> listadeMeses = DateHelper.GeraIntervaloDatasLista(DateHelper.TipoDeIntervaloData.Mensal, _conciliacaoBancariaConfiguracao.DataInicial, _conciliacaoBancariaConfiguracao.DataFinal);
                foreach (var dataIntervaloMes in listadeMeses)
                {
                    _mes = dataIntervaloMes.Month;
                    _ano = dataIntervaloMes.Year;
                    // Each month is queried with the first and last day of the daily list that
                    // fall in it. If that list runs from day 20 of one month to day 10 of the
                    // next, two requests cover days 20 to the month's end and days 1 to 10. A
                    // month with no matching day makes Min throw, and the general catch converts
                    // that exception.
                    _diaInicial = lstDatasDoIntervalo.Where(x => x.Month == dataIntervaloMes.Month && x.Year == dataIntervaloMes.Year).Min().Day;
                    _diaFinal = lstDatasDoIntervalo.Where(x => x.Month == dataIntervaloMes.Month && x.Year == dataIntervaloMes.Year).Max().Day;
                    jsonRetorno = GetExtato();
                    listaRetorno.AddRange(ConverterJsonExtrato(jsonRetorno));
                }

            }
            catch (WebException webException)
            {
                webResponse = webException.Message;
                // When the API returned a body, that body replaces the exception text, so the
                // API's error JSON reaches TrataErro.
                if (webException.Response != null)
                {
                    using (StreamReader streamReader = new StreamReader(webException.Response.GetResponseStream()))
                    {
                        webResponse = streamReader.ReadToEnd();
                    }
                }
                SicoobHelper.TrataErro(webResponse);
            }
            catch (Exception exception)
            {
                SicoobHelper.TrataErro(exception);
            }
            // Both TrataErro overloads always throw, so this return is reached only when every
            // month was fetched and converted.
            return listaRetorno;
        }

        /// <summary>
        /// Deserializes one monthly response into rows; outside production it returns an empty list
        /// whatever the JSON holds.
        /// </summary>
        protected override List<ConciliacaoBancariaDadosRetorno> ConverterJsonExtrato(string json)
        {
            var jsonRetorno = JsonHelper.DeserializeObject<Extrato>(json);

            var listaRetorno = new List<ConciliacaoBancariaDadosRetorno>();
            string id = string.Empty;
            string valor = string.Empty;
            if (_conciliacaoBancariaConfiguracao.Ambiente == Enumerados.Ambiente.Producao)
            {
                foreach (var t in jsonRetorno.resultado.transacoes)
                {
                    // The Id joins the lot date as dd/MM/yyyy, the amount text, and the document
                    // and description with accents removed. The result is filtered by
                    // SomenteLetrasNumeros, stripped of spaces and cut to 100 characters. Trim
                    // needs numeroDocumento and descricao to be non-null.
                    id = TextoHelper.SomenteLetrasNumeros(ConversorHelper.Date(t.dataLote).ToString("dd/MM/yyyy") + t.valor + TextoHelper.RemoveAcentos(t.numeroDocumento.Trim()) + TextoHelper.RemoveAcentos(t.descricao.Trim()), true);
                    id = id.Replace(" ", "");
                    id = TextoHelper.Substring(id, 0, 100);
                    // The dot becomes a comma before parsing, so a debit of 150.25 is parsed from
                    // "150,25" and negated, while a credit keeps the text "150,25".
                    valor = t.valor.Replace(".", ",");
                    listaRetorno.Add(new ConciliacaoBancariaDadosRetorno()
                    {
                        Id = id,
                        Data = t.dataLote,
                        Historico = t.descricao,
                        Documento = t.numeroDocumento,
                        Tipo = t.tipo,
                        Saldo = "0",
                        Valor = t.tipo == "DEBITO" ? (ConversorHelper.Decimal(valor) * -1).ToString() : valor,
                    });
                }
            }

            return listaRetorno;
        }

        /// <summary>
        /// Checks the getter values: outside production the fixed ClientId and statement URL pass,
        /// while the authentication URL and both dates must be set. An unset DateTime equals
        /// MinValue.
        /// </summary>
        public override void ValidarEnvio()
        {
            if (string.IsNullOrWhiteSpace(_conciliacaoBancariaConfiguracao.UrlAPIAutenticacaoExtratoBancario)) throw new RegraDeNegocioException("Url de autenticação não informada no cadastro do banco.");
            if (string.IsNullOrWhiteSpace(_conciliacaoBancariaConfiguracao.UrlAPIExtratoBancario)) throw new RegraDeNegocioException("Url de API não informada no cadastro do banco.");
            if (string.IsNullOrWhiteSpace(_conciliacaoBancariaConfiguracao.ClientId)) throw new RegraDeNegocioException("ClientID não informado no cadastro do banco.");
            if (_conciliacaoBancariaConfiguracao.DataInicial == DateTime.MinValue) throw new RegraDeNegocioException("Data inicial não informada para consultar o extrato.");
            if (_conciliacaoBancariaConfiguracao.DataFinal == DateTime.MinValue) throw new RegraDeNegocioException("Data final não informada para consultar o extrato.");
        }

        /// <summary>
        /// Requests a client-credentials token with a form-encoded body and the configured
        /// certificate, and returns access_token from the JSON reply.
        /// </summary>
        public string PostAuth()
        {
            Comunicacao comunicacao = new Comunicacao(_conciliacaoBancariaConfiguracao.UrlAPIAutenticacaoExtratoBancario, "/token", "");
            comunicacao.asMediaType("application/x-www-form-urlencoded");
            comunicacao.asCertificado(_certificado);
            string bodyEnviar = "grant_type=client_credentials&client_id=" + _conciliacaoBancariaConfiguracao.ClientId + "&scope=cco_transferencias cco_consulta openid";
            string jsonRetorno = comunicacao.PostJsonAsync(bodyEnviar);
            var json = JsonHelper.DeserializeObject<Token>(jsonRetorno);
            return json.access_token;
        }

        /// <summary>
        /// Sends the day bounds, grouping flag and account as query parameters and the bearer token
        /// and client_id as headers.
        /// </summary>
        private string GetExtato()
        {
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();

            parameters.Add("diaInicial", _diaInicial.ToString());
            parameters.Add("diaFinal", _diaFinal.ToString());
            parameters.Add("agruparCNAB", _conciliacaoBancariaConfiguracao.AgruparLancamentosPix);
            parameters.Add("numeroContaCorrente", _conciliacaoBancariaConfiguracao.NumeroContaCorrente.ToString());
            parameterHeaders.Add(new ParameterHeader() { Name = "Authorization", Value = "Bearer " + _token });
            parameterHeaders.Add(new ParameterHeader() { Name = "client_id", Value = _conciliacaoBancariaConfiguracao.ClientId });

            // Month and year are interpolated without padding, so month 3 gives the path segment
            // "extrato/3/" followed by the four-digit year.
            Comunicacao comunicacao = new Comunicacao(_conciliacaoBancariaConfiguracao.UrlAPIExtratoBancario, $"/conta-corrente/v4/extrato/{_mes}/{_ano}", "");
            comunicacao.asParameterHeader(parameterHeaders);
            if (_certificado != null) comunicacao.asCertificado(_certificado);
            return comunicacao.GetAsync(parameters);

        }
    }
}
