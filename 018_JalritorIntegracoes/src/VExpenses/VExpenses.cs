/*
 * Fetches expenses from the VExpenses API for a date range and converts them into Despesas
 * records. The constructor validates the parameters up front. RetornaDespesas then calls
 * GetExpenses, which builds the authorized query, performs the GET and deserializes the reply, and
 * RetornaDespesas maps each entry field by field. Any failure is routed through TratarErro, which
 * turns a JSON error body or raw text into a thrown Exception.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.Integracoes.VExpenses.Entidades;
using Jalritor.Integracoes.VExpenses.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Web;

namespace Jalritor.Integracoes.VExpenses
{
    public class VExpenses
    {
        Parametros _parametros;
        public VExpenses(Parametros parametros)
        {
            _parametros = parametros;
            // Fails at construction if the token or either date is blank, so later calls can
            // assume all three are present.
            ValidarFiltros();
        }

        public List<Despesas> RetornaDespesas()
        {
            List<Despesas> despesas = new List<Despesas>();
            try
            {
                Model.Expenses expense = GetExpenses();
                // Missing relations or integration ids fall back to an empty string before
                // conversion, and a missing payment method id becomes 0.
                expense.data.ForEach(x => despesas.Add(new Despesas()
                {
                    CodCentroCustos = (x.costs_center?.dados?.integration_id ?? "").Int(),
                    CodFuncionarios = (x.user?.dados?.integration_id ?? "").Int(),
                    CodPlanoContas = (x.expense_type?.dados?.integration_id ?? "").Int(),
                    Data = x.date.Date(),
                    Descricao = x.title,
                    Numero = x.id.Int(),
                    Observacao = TextoHelper.Substring(x.observation, 0, 1000),
                    Valor = x.value.Decimal(),
                    CodFormaPagamento = x.payment_method_id ?? 0,
                    DescricaoFormaPagamento = x.payment_method?.dados?.description,
                    UrlImagem = x.reicept_url
            }));
            }
            catch (WebException webException)
            {
                var erro = webException.Message;

                // When the server answered with an error status, its body replaces the generic
                // message so TratarErro can read the API's own error text.
                if (webException.Response != null)
                {
                    using (var responseStream = new System.IO.StreamReader(webException.Response.GetResponseStream()))
                    {
                        erro = responseStream.ReadToEnd();
                    }
                }
                TratarErro(erro);
            }
            catch (Exception ex)
            {
                TratarErro(ex.Message);
            }
            // Reached only on success, since TratarErro never returns normally.
            return despesas;
        }

        private Model.Expenses GetExpenses()
        {
            var header = new ParameterHeader { Name = "Authorization", Value = _parametros.Token };

            var parametros = new Dictionary<string, object>();
            // Overwrites the stored parameters with the normalized yyyy-MM-dd form, so the
            // instance keeps the reformatted dates after the first call.
            _parametros.DataInicial = _parametros.DataInicial.Date().ToString("yyyy-MM-dd");
            _parametros.DataFinal = _parametros.DataFinal.Date().ToString("yyyy-MM-dd");
            // Produces a value of the form date:<start>,<end>; together with date:between it asks
            // for expenses dated within the range, with user, expense type, cost center and
            // payment method included.
            parametros.Add("search", "date:" + _parametros.DataInicial + "," + _parametros.DataFinal);
            parametros.Add("searchFields", "date:between");
            parametros.Add("searchJoin", "and");
            parametros.Add("include", "user,expense_type,costs_center,payment_method");

            string response = new Comunicacao("https://api.vexpenses.com/", "v2/expenses", "").asParameterHeader(header).GetAsync(parametros);

            return JsonHelper.DeserializeObject<Model.Expenses>(response);
        }

        /// <summary>
        /// Throws the message field when the text parses as an error object, and otherwise throws
        /// the raw text itself.
        /// </summary>
        private void TratarErro(string error)
        {
            ExpensesError expensesError;
            try
            {
                expensesError = JsonHelper.DeserializeObject<ExpensesError>(error);
            }
            catch
            {
                throw new Exception(error);
            }

            throw new Exception(expensesError.message);
        }

        private void ValidarFiltros()
        {
            if (string.IsNullOrWhiteSpace(_parametros.Token))
                throw new RegraDeNegocioException("Token de acesso não configurado.").asError();
            if (string.IsNullOrWhiteSpace(_parametros.DataInicial))
                throw new RegraDeNegocioException("Data inicial do período não informada.").asError();
            if (string.IsNullOrWhiteSpace(_parametros.DataFinal))
                throw new RegraDeNegocioException("Data final do período não informada.").asError();
        }
    }
}
