/*
 * Sends clients, products, trips with their revenues and expenses, and invoice items to a remote
 * REST API as upsert records keyed by external_id. Each public Integrar method turns its entity
 * into an Item of field/value pairs and passes it to EnviarDados, which posts it as JSON with a
 * bearer token. The token is instance state: it can come from the constructor, and when it is
 * empty it is fetched through the login endpoint before the first send. It is fetched again
 * whenever a reply reports an expired token. A failed send raises an exception, so a call that
 * sends several records stops at the first one that fails.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Sofit.Entidades;
using Jalritor.Integracoes.Sofit.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Jalritor.Integracoes.Sofit
{
    /// <summary>
    /// Credentials, base address and token live on the instance, so every send made through one
    /// instance shares and renews the same token.
    /// </summary>
    public class Sofit
    {
        /// <summary>
        /// The user name and password are kept only so that SolicitarToken can log in again when
        /// the token is missing or has expired.
        /// </summary>
        private string usuario;
        private string senha;
        private string baseUrl;

        /// <summary>
        /// The getter is public so a caller can read the token that was obtained and pass it to a
        /// new instance. Only the constructor and SolicitarToken set it.
        /// </summary>
        public string token { get; private set; }

        /// <summary>
        /// A tipoAmbiente of 0 selects the staging host and any other value selects the production
        /// host. A null or empty token is accepted; in that case the first send logs in.
        /// </summary>
        public Sofit(string login, string senha, string token, int tipoAmbiente)
        {
            this.usuario = login;
            this.senha = senha;
            this.token = token;

            if (tipoAmbiente == 0)
                this.baseUrl = "https://staging.sofitview.com.br";
            else
                this.baseUrl = "https://sofitview.com.br";
        }

        /// <summary>
        /// Posts the stored credentials to the login endpoint and replaces token with the token
        /// field of the reply. Any failure is rethrown as a new Exception with the same message and
        /// the original as its inner exception.
        /// </summary>
        private void SolicitarToken()
        {
            try
            {
                Login login = new Login();
                login.user_name = usuario;
                login.password = senha;

                var jsonLogin = JsonHelper.SerializeObject(login);

                var comunicacao = new Comunicacao(baseUrl, "/api/v1/users/login", "");
                string responseToken = comunicacao.PostJsonAsync(jsonLogin);

                var response = JsonHelper.DeserializeObject<LoginResponse>(responseToken);

                // If the reply has no token field, token becomes null and the next EnviarDados
                // call will log in again.
                this.token = response.token;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Only EnviarDados reads this, to choose the error text. Despesa and Receita add the trip
        /// code, and the other values add only the record code.
        /// </summary>
        private enum ItemTipo
        {
            [Description("Cliente")]
            Cliente = 1,
            [Description("Fornecedor")]
            Fornecedor = 2,
            [Description("Produto")]
            Produto = 3,
            [Description("Viagem")]
            Viagem = 4,
            [Description("Despesa")]
            Despesa = 5,
            [Description("Receita")]
            Receita = 6,
            [Description("Nota")]
            Nota = 7
        }

        /// <summary>
        /// Posts one record and uses the reply to decide whether to repeat it. A reply saying the
        /// token expired leads to a new login and one more attempt, which the loop allows only
        /// after the first attempt. A failure whose message cannot be parsed as a JSON error reply
        /// is retried, up to five attempts in total, and then reported as an interrupted
        /// connection. Any other parsed error reply is thrown with the record code.
        /// </summary>
        private void EnviarDados(string urlApi, Item item, ItemTipo itemTipo)
        {
            // The login is lazy, so a token passed to the constructor is used as given and is not
            // checked in advance.
            if (String.IsNullOrEmpty(token))
                SolicitarToken();

            // The body is serialized once, so every attempt posts the same body and only the
            // header changes.
            string json = JsonHelper.SerializeObject(item);

            Comunicacao comunicacao = new Comunicacao(baseUrl, urlApi, "");

            ParameterHeader header = new ParameterHeader();

            bool retornoOk = false;

            int tentativa = 0;

            bool retentar;

            do
            {
                tentativa++;

                // Reset on each pass, so only a failure in the current pass can extend the retries
                // toward five attempts.
                retentar = false;

                // The header value is rebuilt on each pass from the current token, so a token
                // renewed in the previous pass goes out on the next attempt.
                header.Name = "Authorization";
                header.Value = $"Bearer {token}";

                comunicacao = comunicacao.asParameterHeader(header);

                string responseRetorno = string.Empty;

                try
                {
                    responseRetorno = comunicacao.PostJsonAsync(json);

                    var response = JsonHelper.DeserializeObject<ItemResponse>(responseRetorno);
                    // A call that succeeds can still return an expired-token reply. In that case
                    // the token is renewed and retornoOk stays false, which repeats the post only
                    // while tentativa is 1. Any other reply counts as accepted, whatever its
                    // statusCode.
                    if (response.statusCode == 401 && response.message.ToLower().Contains("expired token"))
                        SolicitarToken();
                    else
                        retornoOk = true;
                }
                catch (Exception exepApi)
                {
                    #region Integrando

                    ItemResponse responseRetorno2 = new ItemResponse();

                    try
                    {
                        // This branch reads the exception message as the API's JSON error body. If
                        // the message cannot be parsed, the failure is treated as a transport
                        // problem and retried.
                        responseRetorno2 = JsonHelper.DeserializeObject<ItemResponse>(exepApi.Message);
                    }
                    catch (Exception)
                    {
                        // In a do-while loop, continue jumps to the loop condition, where retentar
                        // && tentativa <= 4 keeps the loop going. Trace: attempts 1 to 4 each fail
                        // here and loop again; attempt 5 fails, matches tentativa == 5 and throws
                        // before reaching continue.
                        retentar = true;                        

                        if (tentativa == 5)
                            throw new Exception("A conexão foi interrompida enquanto os dados estavam sendo enviados. Aguarde alguns instantes e tente novamente!");

                        continue;
                    }

                    // Applies the same expired-token rule as the success path: renew the token,
                    // and retry if the loop condition allows it.
                    if (responseRetorno2.statusCode == 401 && responseRetorno2.message.ToLower().Contains("expired token"))
                        SolicitarToken();
                    else
                        retornoOk = true;

                    // Any error reply other than an expired token becomes an exception naming the
                    // record, with the message of the first entry of errors, or the reply's own
                    // message when it has no errors.
                    if (retornoOk)
                    {
                        string mensagem = responseRetorno2.errors?.FirstOrDefault()?.message ?? responseRetorno2.message;
                        string exception = string.Empty;

                        // Find returns null when a field is absent, so these lookups depend on the
                        // record holding trip_id and external_id. Every Integrar method here adds
                        // external_id, and only revenues and expenses, the two kinds that reach
                        // this branch, add trip_id.
                        if (itemTipo == ItemTipo.Despesa || itemTipo == ItemTipo.Receita)
                            exception = string.Format("{0} Viagem:{1} Cod:{2}", mensagem, item.values.Find(x => x.field == "trip_id").value, item.values.Find(x => x.field == "external_id").value);
                        else
                            exception = string.Format("{0} Cod:{1}", mensagem, item.values.Find(x => x.field == "external_id").value);

                        throw new Exception(exception);
                    }

                    #endregion
                }

            }
            while (!retornoOk && tentativa <= 1 || (retentar  && tentativa <= 4));
        }

        /// <summary>
        /// Chooses the endpoints from the two flags. Fornecedor sends a supplier record; cliente,
        /// or neither flag set, sends a customer record. With both flags set, both records are
        /// sent, supplier first, and both use the same Cod as external_id. Example: Fornecedor true
        /// and cliente false sends only the supplier record.
        /// </summary>
        public void IntegrarCliente(Cliente cliente)
        {
            try
            {
                Item itemPessoaJuridica = new Item();

                Item itemPessoaFisica = new Item();
                    
                List<Value> values;
                Value value;

                string urlAPi = string.Empty;

                //isOutraEmpresa
                if(cliente.Fornecedor)
                {
                    //item pessoa juridica
                    values = new List<Value>();

                    value = new Value();
                    value.field = "social_name";
                    value.value = cliente.Descricao;
                    values.Add(value);

                    value = new Value();
                    value.field = "active";
                    value.value = "true";
                    values.Add(value);

                    value = new Value();
                    value.field = "type";
                    value.value = "Outros";
                    values.Add(value);

                    value = new Value();
                    value.field = "external_id";
                    value.value = cliente.Cod.ToString();
                    values.Add(value);

                    itemPessoaJuridica.values = values;

                    // upsert_field names the entry in values that identifies an existing record,
                    // so sending the same Cod again updates that record instead of creating
                    // another.
                    itemPessoaJuridica.upsert_field = "external_id";

                    urlAPi = "/api/v1/integrations/upsert/supplier";

                    EnviarDados(urlAPi, itemPessoaJuridica, ItemTipo.Fornecedor);
                }

                // The second half of the test covers a client with neither flag set, so every
                // client produces at least one record.
                if(cliente.cliente || (!cliente.cliente && !cliente.Fornecedor))
                {
                    //item pessoa fisica
                    values = new List<Value>();

                    value = new Value();
                    value.field = "name";
                    value.value = cliente.Descricao;
                    values.Add(value);

                    value = new Value();
                    value.field = "active";
                    value.value = "true";
                    values.Add(value);

                    value = new Value();
                    value.field = "external_id";
                    value.value = cliente.Cod.ToString();
                    values.Add(value);

                    itemPessoaFisica.values = values;

                    itemPessoaFisica.upsert_field = "external_id";
                    urlAPi = "/api/v1/integrations/upsert/customer";

                    EnviarDados(urlAPi, itemPessoaFisica, ItemTipo.Cliente);
                }

            }
            catch (Exception ex)
            {
                // The rewrap keeps the message text, so errors raised in EnviarDados, including
                // the one naming the record code, reach the caller unchanged in Message.
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Sends one product with fixed unit, subsystem and type values. Only the name and
        /// external_id come from the Produto.
        /// </summary>
        public void IntegrarProduto(Produto produto)
        {
            try
            {
                Item itemProduto = new Item();

                List<Value> values = new List<Value>();

                Value value;

                string urlAPi = string.Empty;

                value = new Value();
                value.field = "name";
                value.value = produto.Descricao;
                values.Add(value);

                value = new Value();
                value.field = "measurement_unit_id";
                value.value = "Un - Unidade";
                values.Add(value);

                value = new Value();
                value.field = "sub_system_id";
                value.value = "Ferramentas";
                values.Add(value);

                value = new Value();
                value.field = "active";
                value.value = "true";
                values.Add(value);

                value = new Value();
                value.field = "type";
                value.value = "Outros";
                values.Add(value);

                value = new Value();
                value.field = "external_id";
                value.value = produto.Cod.ToString();
                values.Add(value);

                itemProduto.values = values;

                itemProduto.upsert_field = "external_id";

                EnviarDados("/api/v1/integrations/upsert/item", itemProduto, ItemTipo.Produto);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Sends the trip first, then each revenue, then each expense, each as a separate upsert.
        /// EnviarDados throws when a record is rejected, so a failure stops the sequence: records
        /// after it are not sent, and those already sent remain.
        /// </summary>
        public void IntegrarViagem(Viagem viagem)
        {
            try
            {
                Item itemViagens = new Item();

                Item itemReceitas = new Item();

                Item itemDespesas = new Item();

                List<Value> values = new List<Value>();

                Value value;

                string urlAPi = string.Empty;

                #region [ Viagens ]

                value = new Value();
                value.field = "vehicle_id";
                value.value = viagem.PlacaVeiculo;
                values.Add(value);

                value = new Value();
                value.field = "date";
                // Dates are sent as 24-hour text with seconds, the same format used for revenues,
                // expenses and note items.
                value.value = viagem.Data.ToString("yyyy-MM-dd HH:mm:ss");
                values.Add(value);

                // employee_id is left out entirely when no employee is set, rather than being sent
                // empty.
                if (!String.IsNullOrEmpty(viagem.Funcionario))
                {
                    value = new Value();
                    value.field = "employee_id";
                    value.value = viagem.Funcionario;
                    values.Add(value);
                }

                value = new Value();
                value.field = "status";
                value.value = "Terminada";
                values.Add(value);

                value = new Value();
                value.field = "commission_value";
                // The amount is formatted through FormatHelper with 2 decimals and '.' as
                // separator. The other amounts use the same helper with different digit counts.
                value.value = FormatHelper.ValorDecimalToString(viagem.Comissao, 2, '.');
                values.Add(value);

                value = new Value();
                value.field = "external_id";
                value.value = viagem.Cod.ToString();
                values.Add(value);

                itemViagens.values = (values);

                itemViagens.upsert_field = "external_id";

                EnviarDados("/api/v1/integrations/upsert/trip", itemViagens, ItemTipo.Viagem);

                #endregion

                #region [ Receitas ]
                // itemReceitas is reused, but values gets a new list before each send, so each
                // post carries only the current revenue's fields.
                foreach (var item in viagem.Receita)
                {
                    values = new List<Value>();

                    value = new Value();
                    value.field = "trip_id";
                    // trip_id comes from the revenue's own CodViagens, not from viagem.Cod.
                    value.value = item.CodViagens.ToString();
                    values.Add(value);

                    value = new Value();
                    value.field = "date";
                    value.value = item.Data.ToString("yyyy-MM-dd HH:mm:ss");
                    values.Add(value);

                    value = new Value();
                    value.field = "final_value";
                    value.value = FormatHelper.ValorDecimalToString(item.Valor, 2, '.');
                    values.Add(value);

                    value = new Value();
                    value.field = "external_id";
                    // Prefixes tell the record kinds apart. Cod 42 becomes REC-42 here, DESP-42
                    // for a trip expense and IT-42 for a note item; the last two go to the same
                    // expense endpoint.
                    value.value = String.Format($"REC-{item.Cod.ToString()}");
                    values.Add(value);

                    itemReceitas.values = (values);

                    itemReceitas.upsert_field = "external_id";

                    EnviarDados("/api/v1/integrations/upsert/revenue", itemReceitas, ItemTipo.Receita);
                }
                #endregion

                #region [ Despesas Viagens ]

                foreach (var item in viagem.Despesa)
                {
                    values = new List<Value>();

                    value = new Value();
                    value.field = "trip_id";
                    value.value = item.CodViagens.ToString();
                    values.Add(value);

                    value = new Value();
                    value.field = "date";
                    // The expense keeps its date and its time separately. The short date and the
                    // Hora text are joined, parsed back into a DateTime by ConversorHelper.Date,
                    // and then written in the common format.
                    value.value = ConversorHelper.Date($"{FormatHelper.Data(item.Data, FormatHelper.FormatData.DataCurta)} {FormatHelper.Hora(item.Hora, FormatHelper.FormatHoraMinuto.HoraLonga)}").ToString("yyyy-MM-dd HH:mm:ss");
                    values.Add(value);

                    value = new Value();
                    value.field = "vehicle_id";
                    value.value = item.PlacaVeiculo;
                    values.Add(value);

                    value = new Value();
                    value.field = "item_id";
                    value.value = item.CodProdutos.ToString();
                    values.Add(value);

                    value = new Value();
                    value.field = "quantity";
                    // A zero quantity is sent as 1, so an expense with no quantity counts as one
                    // unit at unit_value.
                    value.value = item.Quantidade == 0 ? "1" : FormatHelper.ValorDecimalToString(item.Quantidade, 2, '.');
                    values.Add(value);

                    value = new Value();
                    value.field = "unit_value";
                    // The unit value keeps 4 decimals here, compared with 2 for quantities and 8
                    // for note items.
                    value.value = FormatHelper.ValorDecimalToString(item.Valor, 4, '.');
                    values.Add(value);

                    // odometer is sent only when the reading is positive; a zero or negative
                    // reading leaves the field out.
                    if (item.Hodometro > 0)
                    {
                        value = new Value();
                        value.field = "odometer";
                        value.value = FormatHelper.ValorDecimalToString(item.Hodometro, 2, '.');
                        values.Add(value);
                    }

                    value = new Value();
                    value.field = "external_id";
                    value.value = String.Format($"DESP-{item.Cod.ToString()}");
                    values.Add(value);

                    itemDespesas.values = (values);

                    itemDespesas.upsert_field = "external_id";

                    EnviarDados("/api/v1/integrations/upsert/expense", itemDespesas, ItemTipo.Despesa);
                }

                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Sends each item of an invoice as its own expense record. Date, vehicle, supplier,
        /// employee, note number and service order come from the Nota; product, quantity, value and
        /// code come from the item. An empty NotasItens sends nothing.
        /// </summary>
        public void IntegrarNotas(Nota nota)
        {
            try
            {
                Item itemDespesas = new Item();

                List<Value> values = new List<Value>();

                Value value;

                string urlAPi = string.Empty;

                int count = 1;

                //Notas(Despesas)
                foreach (var item in nota.NotasItens)
                {
                    values = new List<Value>();

                    value = new Value();
                    value.field = "date";
                    // Each item is stamped with the issue time plus count minutes, and count
                    // starts at 1. The first item is one minute after DataEmissao and the third is
                    // three minutes after, so the items of one note get distinct times.
                    value.value = nota.DataEmissao.AddMinutes(count).ToString("yyyy-MM-dd HH:mm:ss");
                    values.Add(value);

                    // Tyre purchases carry no vehicle and use a fixed item name in place of the
                    // product code.
                    if (!nota.CompraPneus)
                    {
                        value = new Value();
                        value.field = "vehicle_id";
                        value.value = nota.PlacaVeiculo;
                        values.Add(value);
                    }

                    value = new Value();
                    value.field = "item_id";
                    if(!nota.CompraPneus)
                        value.value = item.CodProdutos.ToString();
                    else
                        value.value = "Compra de pneu";
                    values.Add(value);

                    if (nota.CodClientes > 0)
                    {
                        value = new Value();
                        value.field = "supplier_id";
                        value.value = nota.CodClientes.ToString();
                        values.Add(value);
                    }

                    if (!String.IsNullOrEmpty(nota.Funcionario))
                    {
                        value = new Value();
                        value.field = "employee_id";
                        value.value = nota.Funcionario;
                        values.Add(value);
                    }

                    value = new Value();
                    value.field = "quantity";

                    if (!nota.CompraPneus)
                        value.value = FormatHelper.ValorDecimalToString(item.Quantidade, 2, '.');
                    else
                        value.value = ConversorHelper.Int(item.Quantidade);

                    values.Add(value);
                    
                    value = new Value();
                    value.field = "unit_value";
                    value.value = FormatHelper.ValorDecimalToString(item.Valor, 8, '.');
                    values.Add(value);

                    value = new Value();
                    // cf_3 repeats the note number on every item of the note.
                    value.field = "cf_3";
                    value.value = nota.Numero.ToString();
                    values.Add(value);

                    if (nota.NumeroOSSofit > 0)
                    {
                        value = new Value();
                        value.field = "service_order_id";
                        // The service order is sent as ORD- plus the number padded with leading
                        // zeros to six digits, so 123 becomes ORD-000123. Numbers with more than
                        // six digits are kept whole.
                        value.value = $"{"ORD-"}{nota.NumeroOSSofit.ToString().PadLeft(6, '0')}";
                        values.Add(value);
                    }

                    value = new Value();
                    value.field = "external_id";
                    value.value = string.Format($"IT-{item.Cod.ToString()}");
                    values.Add(value);

                    itemDespesas.values = (values);
                    itemDespesas.upsert_field = "external_id";

                    EnviarDados("/api/v1/integrations/upsert/expense", itemDespesas, ItemTipo.Nota);

                    count++;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }
    }

    namespace Model
    {
        class Login
        {
            public string user_name { get; set; }
            public string password { get; set; }
        }

        class LoginResponse
        {
            public string token { get; set; }
        }

        /// <summary>
        /// One upsert request: the record's field/value pairs plus the name of the field used to
        /// match an existing record.
        /// </summary>
        class Item
        {
            public List<Value> values { get; set; }

            public string upsert_field { get; set; }
        }

        class Value
        {
            public string field { get; set; }

            /// <summary>
            /// This is typed as Object. Most values set here are strings, including booleans
            /// written as "true", while the tyre quantity takes whatever ConversorHelper.Int
            /// returns.
            /// </summary>
            public Object value { get; set; }
        }

        /// <summary>
        /// Used for both the normal reply and the error body parsed from exception messages in
        /// EnviarDados, where statusCode, message and errors are read.
        /// </summary>
        class ItemResponse
        {
            public int statusCode { get; set; }

            public string error { get; set; }

            public string message { get; set; }

            public List<Error> errors { get; set; }
        }

        /// <summary>
        /// Only message is read, and only from the first entry of errors.
        /// </summary>
        class Error
        {
            public int statusCode { get; set; }

            public string error { get; set; }

            public string message { get; set; }
        }
    }

    namespace Entidades
    {
        public class Cliente
        {
            public int Cod { get; set; }

            public string Descricao { get; set; }

            /// <summary>
            /// Fornecedor and cliente together decide which records IntegrarCliente sends.
            /// </summary>
            public bool Fornecedor { get; set; }

            public bool cliente { get; set; }
        }

        public class Produto
        {
            public int Cod { get; set; }

            public string Descricao { get; set; }

        }

        public class Viagem
        {
            public int Cod { get; set; }

            public DateTime Data { get; set; }

            public string PlacaVeiculo { get; set; }

            public List<Despesa> Despesa { get; set; }

            public List<Receita> Receita { get; set; }

            public string Funcionario { get; set; }

            public decimal Comissao { get; set; }
        }

        /// <summary>
        /// Serves both trip expenses and invoice items. For invoice items, only Cod, CodProdutos,
        /// Quantidade and Valor are read.
        /// </summary>
        public class Despesa
        {
            public int Cod { get; set; }

            public int CodNotas { get; set; }

            public int CodViagens { get; set; }

            public DateTime Data { get; set; }

            /// <summary>
            /// Time of day as text, joined to Data when a trip expense is sent.
            /// </summary>
            public string Hora { get; set; }

            public int CodProdutos { get; set; }

            public string PlacaVeiculo { get; set; }

            public decimal Valor { get; set; }

            public decimal Quantidade { get; set; }

            public decimal Hodometro { get; set; }

        }

        public class Receita
        {
            public int Cod { get; set; }

            public int CodViagens { get; set; }

            public DateTime Data { get; set; }

            public decimal Valor { get; set; }

        }

        public class Nota
        {
            /// <summary>
            /// NotasItens starts as an empty list, so IntegrarNotas can iterate a new Nota without
            /// a null check.
            /// </summary>
            public Nota()
            {
                this.NotasItens = new List<Despesa>();
            }

            public int Cod { get; set; }

            public long Numero { get; set; }

            public int CodClientes { get; set; }

            public string Cliente { get; set; }

            public DateTime DataEmissao { get; set; }

            /// <summary>
            /// Sent as a service order reference only when it is greater than zero.
            /// </summary>
            public int NumeroOSSofit { get; set; }

            public int CodEmpresas { get; set; }

            public string PlacaVeiculo { get; set; }

            /// <summary>
            /// When true, IntegrarNotas uses the tyre-purchase form: no vehicle, a fixed item name
            /// and an integer quantity.
            /// </summary>
            public bool CompraPneus { get; set; }

            public string Funcionario { get; set; }

            public List<Despesa> NotasItens { get; set; }
        }
    }    
}
