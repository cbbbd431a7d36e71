/*
 * Creates, looks up and refunds Pix charges over a bank's Pix HTTP API, and renews the access
 * token those calls send. Each public operation picks a URL path from configuracao.Banco (and, for
 * BCODOBRASIL, from VersaoAPIPixBB). It then runs a loop of at most two passes that applies the
 * bearer token and certificate, sends the request and maps the bank-specific reply into a result
 * object. When the error text looks like an authorization failure, the loop calls
 * SolicitarTokenAcesso and tries again with whatever token the configuration then holds; other
 * errors become exceptions with a readable message.
 */
using System;
using System.Net;
using System.Globalization;
using Jalritor.Integracoes.Bancos.Pix.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.Integracoes.Bancos.Pix
{
    /// <summary>
    /// Stateless apart from the Configuracao it is given; every operation reads bank, paths, token
    /// and certificate from it.
    /// </summary>
    public class Pix
    {
        /// <summary>
        /// The retry loops read TokenAPIPix from this object at the start of every pass, so a
        /// refresh that updates it takes effect on the next pass.
        /// </summary>
        private Configuracao configuracao;

        public Pix(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Sends a PUT that creates the charge under cobrancaPix.TXID and returns QR text,
        /// copy-and-paste code, txid and validity from the reply. Falha becomes true only in
        /// developer mode, where an unrecognised error is returned instead of thrown.
        /// </summary>
        public CobrancaPixRetorno CriarCobrancaPix(Entidades.CobrancaPix cobrancaPix)
        {
            CobrancaPixRetorno RetornoRequisicao = new CobrancaPixRetorno();
            RetornoRequisicao.Falha = false;
            // Only appended to in developer mode; otherwise it stays empty.
            RetornoRequisicao.DadosRequisicaoAPI = string.Empty;

            CobrancaResponse cobrancaResponse;
            CobResponse cobResponse;
            string jsonRetorno = string.Empty;
            string jsonRequest;
            // calendario and valor are created up front because their members are set below;
            // devedor, txid and info_adicionais are never assigned here and stay null.
            Model.Cobranca cobranca = new Model.Cobranca();
            cobranca.calendario = new Calendario();
            cobranca.valor = new Valor();

            cobranca.chave = configuracao.ChavePix;
            // Local clock time with no offset and a space rather than a 'T' between date and time.
            cobranca.calendario.criacao = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
            // The configured duration is multiplied by 60, so a setting of 30 sends 1800.
            cobranca.calendario.expiracao = ConversorHelper.Int(configuracao.TempoDuracaoQRCodePix * 60);
            cobranca.status = EnumHelper.RetornaDescricaoDoEnumerado(StatusPix.ATIVA, true);
            // The value is formatted to two decimals with the invariant culture, so 1234.5 always
            // gives "1234.50".
            cobranca.valor.original = cobrancaPix.Valor.ToString("0.00", CultureInfo.InvariantCulture);
            // These two are set even though they carry nothing; the null-ignoring option used for
            // PERNAMBUCANASFINANCCFI drops only nulls, so 0 and the empty string stay in that body
            // too.
            cobranca.valor.modalidadeAlteracao = 0;
            cobranca.solicitacaopagador = string.Empty;
            // ServicePointManager.SecurityProtocol is a process-wide static, so this also affects
            // connections opened elsewhere afterwards.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Any bank not tested below keeps this empty path.
            string api = "";
            if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                api = "/v2/cob-emv/" + cobrancaPix.TXID;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOBRASIL)
            {
                // For BCODOBRASIL both the path and the reply field read later depend on
                // VersaoAPIPixBB; the application key travels in the query string.
                if (configuracao.VersaoAPIPixBB == VersaoAPIPixBB.v1)
                    api = "/pix/v1/cobqrcode/" + cobrancaPix.TXID + "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
                else
                    api = "/pix/v2/cob/" + cobrancaPix.TXID + "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
            }
            else if (configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST)
                api = "/api/v2/cob/" + cobrancaPix.TXID;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                api = "/cob/" + cobrancaPix.TXID;

            // One Comunicacao is built per call and reused on both passes.
            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURLPix, api, "");

            bool solicitado = false;
            int tentativas = 0;
            // At most two passes: the first sets tentativas to 1, and the loop repeats only while
            // nothing has succeeded and tentativas is still 1. If the second pass also hits an
            // authorization-type error, the token is refreshed again, the loop ends and the result
            // object is returned with whatever was filled so far.
            do
            {
                // Header and certificate are applied inside the loop so the second pass sends the
                // token that SolicitarTokenAcesso may have just stored.
                comunicacao = comunicacao.asAuthenticationHeaderBaerer(configuracao.TokenAPIPix).asCertificado(configuracao.Certificado);
                tentativas++;

                // For PERNAMBUCANASFINANCCFI the null members (devedor, txid, info_adicionais) are
                // left out of the JSON; every other bank goes through the one-argument JsonHelper
                // overload.
                if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                {
                    cobranca.devedor = null;
                    cobranca.txid = null;
                    jsonRequest = JsonHelper.SerializeObject(cobranca, Newtonsoft.Json.NullValueHandling.Ignore);
                }
                else
                {
                    jsonRequest = JsonHelper.SerializeObject(cobranca);
                }


                try
                {
                    // In developer mode, request, path and serialized configuration are
                    // concatenated with no separator. The reply, and any unrecognised exception
                    // text, are appended after the call.
                    if (configuracao.ModoDesenvolvedor)
                    {
                        RetornoRequisicao.DadosRequisicaoAPI = "Request: " + jsonRequest;
                        RetornoRequisicao.DadosRequisicaoAPI += "Api: " + api;
                        RetornoRequisicao.DadosRequisicaoAPI += "Configuração: " + JsonHelper.SerializeObject(configuracao);
                    }

                    // Returns the reply body as a string; any exception it throws lands in the
                    // catch below.
                    jsonRetorno = comunicacao.PutJsonAsync(jsonRequest);

                    if (configuracao.ModoDesenvolvedor)
                    {
                        RetornoRequisicao.DadosRequisicaoAPI += "Response: " + jsonRetorno;
                    }


                    // BCODOESTADODORS wraps the charge in a cob object, with the QR text in emv
                    // beside it; the other banks reply with the charge itself and differ only in
                    // which field holds the code.
                    if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                    {
                        cobResponse = JsonHelper.DeserializeObject<CobResponse>(jsonRetorno);
                        cobrancaResponse = cobResponse.cob;
                        RetornoRequisicao.TextoImagemQRCode = cobResponse.emv;
                        RetornoRequisicao.Txid = cobrancaResponse.txid;
                        RetornoRequisicao.TempoValidadePix = cobrancaResponse.calendario.expiracao;
                        RetornoRequisicao.PixCopiaCola = cobrancaResponse.pixCopiaECola;
                    }
                    else if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOBRASIL)
                    {
                        cobrancaResponse = JsonHelper.DeserializeObject<CobrancaResponse>(jsonRetorno);
                        // v1 carries the code in textoImagemQRcode and v2 in pixCopiaECola; either
                        // way the same text fills both result fields.
                        if (configuracao.VersaoAPIPixBB == VersaoAPIPixBB.v1)
                        {
                            RetornoRequisicao.TextoImagemQRCode = cobrancaResponse.textoImagemQRcode;
                            RetornoRequisicao.PixCopiaCola = cobrancaResponse.textoImagemQRcode;
                        }
                        else
                        {
                            RetornoRequisicao.TextoImagemQRCode = cobrancaResponse.pixCopiaECola;
                            RetornoRequisicao.PixCopiaCola = cobrancaResponse.pixCopiaECola;
                        }
                        RetornoRequisicao.Txid = cobrancaResponse.txid;
                        RetornoRequisicao.TempoValidadePix = cobrancaResponse.calendario.expiracao;
                    }
                    else if (configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST)
                    {
                        cobrancaResponse = JsonHelper.DeserializeObject<CobrancaResponse>(jsonRetorno);
                        RetornoRequisicao.TextoImagemQRCode = cobrancaResponse.pixCopiaECola;
                        RetornoRequisicao.Txid = cobrancaResponse.txid;
                        RetornoRequisicao.PixCopiaCola = cobrancaResponse.pixCopiaECola;
                        RetornoRequisicao.TempoValidadePix = cobrancaResponse.calendario.expiracao;
                    }
                    else if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                    {
                        cobrancaResponse = JsonHelper.DeserializeObject<CobrancaResponse>(jsonRetorno);
                        // This bank names the code brcode, and it fills both the QR text and the
                        // copy-and-paste field.
                        RetornoRequisicao.TextoImagemQRCode = cobrancaResponse.brcode;
                        RetornoRequisicao.Txid = cobrancaResponse.txid;
                        RetornoRequisicao.PixCopiaCola = cobrancaResponse.brcode;
                        RetornoRequisicao.TempoValidadePix = cobrancaResponse.calendario.expiracao;
                    }
                 

                    // Reached for any bank once the PUT returns and mapping does not throw; a bank
                    // without a branch above ends with empty result fields.
                    solicitado = true;
                }
                catch (Exception Ex)
                {
                    // Authorization-type failures are detected by lower-cased substring matches on
                    // the message, and a blank message counts only for BCOOURINVEST. A match
                    // refreshes the token and lets the loop try again instead of throwing.
                    if (Ex.Message.ToLower().Contains("acessonegado") ||
                        Ex.Message.ToLower().Contains("requisicaoinvalida") ||
                        Ex.Message.ToLower().Contains("credentials must be provided") ||
                        Ex.Message.ToLower().Contains("bad credentials") ||
                        (string.IsNullOrWhiteSpace(Ex.Message) && configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST) ||
                        Ex.Message.ToLower().Contains("acesso negado") ||
                        Ex.Message.ToLower().Contains("cannot convert access token to json") ||
                        Ex.Message.ToLower().Contains("unauthorized") ||
                        Ex.Message.ToLower().Contains("nao autorizado"))
                    {
                        // The error text SolicitarTokenAcesso returns is not checked; if the
                        // refresh failed, the second pass runs with the old token.
                        new Pix(configuracao).SolicitarTokenAcesso();
                    }
                    else
                    {
                        // Certificate-related texts and the database-communication text get their
                        // own messages; anything else is passed through
                        // ErrosHelper.DesserializarErro.
                        if (Ex.Message.ToLower().Contains("ssl with client authentication is required") || Ex.Message.ToLower().Contains("you don't have permission to access"))
                            throw new Exception("Certificado não encontrado ou inválido: " + ErrosHelper.DesserializarErro(Ex.Message));
                        else if (Ex.Message.ToLower().Contains("erro na comunicacao com o banco de dados"))
                            throw new Exception("Problema na comunicação com a API do Pix. Possível instabilidade no serviço.");
                        else if (configuracao.ModoDesenvolvedor)
                        {
                            // This is the only path where an error ends the call without an
                            // exception: developer mode returns Falha = true with the exception
                            // text appended to the logged request data.
                            RetornoRequisicao.DadosRequisicaoAPI = RetornoRequisicao.DadosRequisicaoAPI + "Exception: " + Ex.Message;
                            RetornoRequisicao.Falha = true;
                            return RetornoRequisicao;
                        }
                        else
                            throw new Exception(ErrosHelper.DesserializarErro(Ex.Message));
                    }
                }
            }
            while (!solicitado && tentativas <= 1);

            // Reached after a success, or after two authorization-type failures in a row.
            return RetornoRequisicao;
        }

        /// <summary>
        /// Fetches a charge by txId with a GET and maps status, amount and the first payment's
        /// end-to-end id; retries and error handling follow CriarCobrancaPix but with no
        /// developer-mode or certificate branch.
        /// </summary>
        public ConsultarCobrancaPixRetorno ConsultarCobrancaPix(string txId)
        {
            ConsultarCobrancaPixRetorno RetornoRequisicao = new ConsultarCobrancaPixRetorno();
            ConsultarCobrancaResponse consultarCobrancaResponse = new ConsultarCobrancaResponse();
            string jsonRetorno;
            string api = "";

            // Paths match the create call, except that BCODOBRASIL v1 reads from /pix/v1/cob/
            // rather than cobqrcode.
            if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                api = "/v2/cob/" + txId;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOBRASIL)
                if (configuracao.VersaoAPIPixBB == VersaoAPIPixBB.v1)
                    api = "/pix/v1/cob/" + txId + "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
                else
                    api = "/pix/v2/cob/" + txId + "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST)
                api = "/api/v2/cob/" + txId;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                api = "/cob/" + txId;

            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURLPix, api, "");

            bool consultado = false;
            int tentativas = 0;
            do
            {
                // Reapplied on each pass so a token refreshed in the catch below is sent on the
                // retry.
                comunicacao = comunicacao.asAuthenticationHeaderBaerer(configuracao.TokenAPIPix).asCertificado(configuracao.Certificado);
                tentativas++;
                try
                {
                    jsonRetorno = comunicacao.GetAsync();
                    consultarCobrancaResponse = JsonHelper.DeserializeObject<ConsultarCobrancaResponse>(jsonRetorno);
                    RetornoRequisicao.Txid = consultarCobrancaResponse.txid;
                    RetornoRequisicao.Status = consultarCobrancaResponse.status;
                    RetornoRequisicao.StatusPix = Bancos.RetornaStatusPix(consultarCobrancaResponse.status);
                    // The number ConversorHelper.Decimal parses from valor.original is divided by
                    // 100, so a parsed 1234 is returned as 12.34.
                    RetornoRequisicao.Valor = ConversorHelper.Decimal(consultarCobrancaResponse.valor.original) / 100;
                    // E2eid comes from the first entry of pix only; a null or empty list gives
                    // string.Empty rather than null.
                    if (consultarCobrancaResponse.pix != null && consultarCobrancaResponse.pix.Count > 0)
                        RetornoRequisicao.E2eid = consultarCobrancaResponse.pix[0].endToEndId;
                    else
                        RetornoRequisicao.E2eid = string.Empty;

                    consultado = true;
                }
                catch (Exception Ex)
                {
                    // The same authorization-type tests as the create call, including the
                    // blank-message case for BCOOURINVEST.
                    if (Ex.Message.ToLower().Contains("acessonegado") ||
                        Ex.Message.ToLower().Contains("requisicaoinvalida") ||
                        Ex.Message.ToLower().Contains("credentials must be provided") ||
                        Ex.Message.ToLower().Contains("bad credentials") ||
                        (string.IsNullOrWhiteSpace(Ex.Message) && configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST) ||
                        Ex.Message.ToLower().Contains("acesso negado") ||
                        Ex.Message.ToLower().Contains("cannot convert access token to json") ||
                        Ex.Message.ToLower().Contains("unauthorized") ||
                        Ex.Message.ToLower().Contains("nao autorizado"))
                    {
                        new Pix(configuracao).SolicitarTokenAcesso();
                    }
                    else
                    {
                        // Certificate errors have no separate wording here and reach the generic
                        // ErrosHelper text.
                        if (Ex.Message.ToLower().Contains("erro na comunicacao com o banco de dados"))
                            throw new Exception("Problema na comunicação com a API do Pix. Possível instabilidade no serviço.");
                        else
                            throw new Exception(ErrosHelper.DesserializarErro(Ex.Message));
                    }
                }
            }
            while (!consultado && tentativas <= 1);

            // After two authorization-type failures the object is returned with its default
            // values.
            return RetornoRequisicao;
        }

        /// <summary>
        /// Requests a refund of valor for the payment e2eId under the refund id txId with a PUT and
        /// returns the refund status. A refund that already exists stops the loop without an
        /// exception and is reported through MensagemRetorno.
        /// </summary>
        public RealizarDevolucaoPixRetorno RealizarDevolucaoPix(string e2eId, string txId, decimal valor)
        {
            RealizarDevolucaoPixRetorno RetornoRequizicao = new RealizarDevolucaoPixRetorno();
            Devolucao devolucao = new Devolucao();
            // Starts as a non-null empty object and is replaced only after a PUT returns, which
            // decides the duplicate check in the catch below.
            DevolucaoResponse devolucaoResponse = new DevolucaoResponse();

            // This uses the same string conversion as the charge value.
            devolucao.valor = valor.ToString("0.00", CultureInfo.InvariantCulture);
            string host = configuracao.BaseURLPix;
            string api = "";

            // The refund path nests txId under the payment's e2eId: for example, e2eId E1 and txId
            // D1 give /v2/pix/E1/devolucao/D1 for BCODOESTADODORS.
            if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                api = "/v2/pix/" + e2eId + "/devolucao/" + txId;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOBRASIL)
                if (configuracao.VersaoAPIPixBB == VersaoAPIPixBB.v1)
                    api = "/pix/v1/pix/" + e2eId + "/devolucao/" + txId + "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
                else
                    api = "/pix/v2/pix/" + e2eId + "/devolucao/" + txId + "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST)
                api = "/api/v2/pix/" + e2eId + "/devolucao/" + txId;
            else if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                api = "/pix/" + e2eId + "/devolucao/" + txId;

            Comunicacao comunicacao = new Comunicacao(host, api, "");

            bool devolucaoPix = false;
            int tentativas = 0;
            do
            {
                comunicacao = comunicacao.asAuthenticationHeaderBaerer(configuracao.TokenAPIPix).asCertificado(configuracao.Certificado);
                tentativas++;

                // The body is the same on both passes; only the headers can change.
                string jsonRequest = JsonHelper.SerializeObject(devolucao);
                try
                {
                    string jsonRetorno = comunicacao.PutJsonAsync(jsonRequest);
                    devolucaoResponse = JsonHelper.DeserializeObject<DevolucaoResponse>(jsonRetorno);
                    RetornoRequizicao.Status = devolucaoResponse.status;
                    devolucaoPix = true;
                }
                catch (Exception Ex)
                {
                    if (Ex.Message.ToLower().Contains("acessonegado") ||
                        Ex.Message.ToLower().Contains("requisicaoinvalida") ||
                        Ex.Message.ToLower().Contains("credentials must be provided") ||
                        Ex.Message.ToLower().Contains("bad credentials") ||
                        (string.IsNullOrWhiteSpace(Ex.Message) && configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST) ||
                        Ex.Message.ToLower().Contains("acesso negado") ||
                        Ex.Message.ToLower().Contains("cannot convert access token to json") ||
                        Ex.Message.ToLower().Contains("unauthorized") ||
                        Ex.Message.ToLower().Contains("nao autorizado"))
                    {
                        new Pix(configuracao).SolicitarTokenAcesso();
                    }
                    else if (Ex.Message.ToLower().Contains("solicitação de devolução já existente no banco de dados") || Ex.Message.ToLower().Contains("o campo id já existe e não é válido."))
                    {
                        // A refund that already exists is matched on two lower-cased message
                        // texts. Because the PUT threw before devolucaoResponse was reassigned, it
                        // is still the initial object, so the bank test decides: BCODOESTADODORS
                        // appends the translated error text, and every other bank clears the
                        // message.
                        if (devolucaoResponse != null && configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                        {
                            RetornoRequizicao.MensagemRetorno += ErrosHelper.DesserializarErro(Ex.Message);
                        }
                        else
                        {
                            RetornoRequizicao.MensagemRetorno = string.Empty;
                        }
                        // break leaves the do-while at once, skipping the retry check and leaving
                        // Status unset.
                        break;
                    }
                    else
                    {
                        if (Ex.Message.ToLower().Contains("erro na comunicacao com o banco de dados"))
                            throw new Exception("Problema na comunicação com a API do Pix. Possível instabilidade no serviço.");
                        else
                            throw new Exception(ErrosHelper.DesserializarErro(Ex.Message));
                    }
                }
            }
            while (!devolucaoPix && tentativas <= 1);

            return RetornoRequizicao;
        }

        /// <summary>
        /// Renews the Pix token and stores it in configuracao.TokenAPIPix, where the retries above
        /// read it. Banks with a Pix login of their own use it; the others ask the Pix base URL
        /// for a client-credentials token. Returns the error text, or an empty string.
        /// </summary>
        public string SolicitarTokenAcesso()
        {
            // Four banks delegate to their own Login class and return its result. Every other
            // value, including BCODOESTADODORS, BCOOURINVEST and PERNAMBUCANASFINANCCFI, falls
            // through to the client-credentials request.
            switch (configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.BCODOBRASIL:
                    return new BB.Login(configuracao).SolicitarTokenAcessoPix();
                case BancoHelper.NumeroBanco.BANCOOB:
                    return new Sicoob.Login(configuracao).SolicitarTokenAcessoPix();
                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:
                    return new Sicredi.Login(configuracao).SolicitarTokenAcessoPix();
                case BancoHelper.NumeroBanco.BCOBRADESCO:
                    return new Bradesco.Login(configuracao).SolicitarTokenAcesso();
            }

            try
            {
                // The scope string is fixed and covers read and write on charges, Pix and
                // webhooks.
                configuracao.TokenAPIPix = TokenClientCredentials(configuracao.BaseURLPix, configuracao.ClientIDPix, configuracao.ClientSecretPix,
                    configuracao.Certificado, "cob.read cob.write pix.read pix.write webhook.read webhook.write");
            }
            catch (Exception ex)
            {
                // Errors are returned rather than thrown, so the retry loops keep going;
                // TokenAPIPix then keeps its previous value.
                return ErrosHelper.DesserializarErro(ex.Message);
            }

            return string.Empty;
        }

        /// <summary>
        /// A client-credentials token of the given scope from {url}/oauth/token (client id and
        /// secret as basic authentication, the certificate on the connection).
        /// </summary>
        internal static string TokenClientCredentials(string url, string clientId, string clientSecret, X509Certificate2 certificado, string escopo)
        {
            // Client id and secret are joined with a colon (for example "abc" and "xyz" give
            // "abc:xyz"), then ASCII-encoded and Base64-encoded for the Basic header.
            byte[] clientIdSecret = System.Text.Encoding.ASCII.GetBytes(clientId + ":" + clientSecret);
            // Sets the same process-wide protocol as the charge calls, since this can run outside
            // them.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            // The body is form-encoded text, sent with the form media type to /oauth/token under
            // the given URL.
            string retorno = new Comunicacao(url, "/oauth/token", "")
                .asAuthenticationHeaderBasic(Convert.ToBase64String(clientIdSecret))
                .asCertificado(certificado)
                .asMediaType("application/x-www-form-urlencoded")
                .PostJsonAsync("grant_type=client_credentials&scope=" + escopo);
            // JObject.Parse throws when the reply is not a JSON object; that exception reaches the
            // catch in SolicitarTokenAcesso.
            return ConversorHelper.String(Newtonsoft.Json.Linq.JObject.Parse(retorno)["access_token"]);
        }
    }
}
