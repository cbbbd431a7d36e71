/*
 * Runs Pix charge operations for one company against a bank API: it queries, creates and refunds
 * charges, and checks that an access token can be obtained. Each public operation starts with
 * CarregaConfiguracaoPix. That method reads one bank row from TAB_Bancos, found through a card
 * brand or a bank code, into a Configuracao with credentials, QR code lifetime and certificate,
 * and returns the token stored for that bank. The query, create and refund operations then call
 * Bancos with that configuration and pass the configuration's token and the stored one to
 * AtualizaTokenApiPix, which writes the token back when they differ. All methods share the one
 * database context held by the instance.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Security.Cryptography.X509Certificates;
using System.Linq;
using Jalritor.Util.UI;
using Jalritor.Integracoes.Bancos;
using Jalritor.Integracoes.Bancos.Entidades;
using Evvavex.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Enumerados;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Integracoes.Pix
{
    public class Integracao
    {
        /// <summary>
        /// Company whose certificate and certificate password are used when the bank has no
        /// ModoBank intermediary and its bank number is not 748.
        /// </summary>
        public int _codEmpresas;
        /// <summary>
        /// Context used for every read and for the token save. Passing one in lets the caller share
        /// its context; otherwise a new one is created here.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// When set, a failed status query in ConsultarCobrancaPix produces a message asking
        /// whether to delete anyway, instead of the bare API message.
        /// </summary>
        private bool _erroExclusao = false;

        public Integracao(int codEmpresas, DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
            _codEmpresas = codEmpresas;
        }

        /// <summary>
        /// Fluent switch that sets the delete-confirmation flag and returns the same instance, so
        /// it can be chained before ConsultarCobrancaPix. The flag stays set for the life of the
        /// instance.
        /// </summary>
        public Integracao asMensagemConfirmacaoExclusao()
        {
            _erroExclusao = true;
            return this;
        }

        /// <summary>
        /// Queries a charge by txId using the bank linked to the card brand codBandeira. Business
        /// exceptions, from loading the configuration or from the bank call, are rethrown as new
        /// RegraDeNegocioException carrying only the message; any other failure becomes a plain
        /// Exception.
        /// </summary>
        public ConsultarCobrancaPixRetorno ConsultarCobrancaPix(string txId, int codBandeira)
        {
            Configuracao configuracaoPix = new Configuracao();
            string tokenAtual = string.Empty;
            string msgErroPersonalizada = string.Empty;
            try
            {
                tokenAtual = CarregaConfiguracaoPix(ref configuracaoPix, codBandeira);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }

            ConsultarCobrancaPixRetorno retornoConsultaCobrancaPix = new ConsultarCobrancaPixRetorno();

            try
            {
                retornoConsultaCobrancaPix = new Bancos(configuracaoPix).ConsultarCobrancaPix(txId);
                // Runs only after a successful query, so a token held by the configuration is
                // persisted only when the bank call did not throw.
                AtualizaTokenApiPix(codBandeira, configuracaoPix.TokenAPIPix, tokenAtual);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception exception)
            {
                msgErroPersonalizada = exception.Message;

                // Example: an API message "timeout" becomes a line saying the status could not be
                // checked, then "Mensagem de retorno da API: timeout", then the question whether
                // to delete anyway.
                if (_erroExclusao)
                {
                    msgErroPersonalizada = $"\nMensagem de retorno da API: {msgErroPersonalizada}";
                    msgErroPersonalizada = $"\nNão foi possível verificar o status da cobrança Pix. {msgErroPersonalizada} \n Deseja excluir mesmo assim?";
                }

                throw new Exception(msgErroPersonalizada);
            }

            return retornoConsultaCobrancaPix;
        }

        /// <summary>
        /// Creates a charge for the given value, paid through the bank linked to the brand. The
        /// configuration is loaded outside the try, so its exceptions reach the caller unwrapped.
        /// </summary>
        public CobrancaPixRetorno CriarCobrancaPix(ERP.Dominio.Integracoes.Pix.Entidades.DadosCobrancaPix dadosCobrancaPix)
        {
            CobrancaPixRetorno retornoCobrancaPix;
            CobrancaPix dataCobrancePix = new CobrancaPix();
            Configuracao configuracaoPix = new Configuracao();
            string tokenAtual = CarregaConfiguracaoPix(ref configuracaoPix, dadosCobrancaPix.CodBandeira);
            dataCobrancePix.Valor = dadosCobrancaPix.Valor;
            // The payer's CPF, CNPJ and name are filled only when the client code is above zero
            // and the client row exists; otherwise the charge carries just the value.
            if (dadosCobrancaPix.CodCliente > 0)
            {
                var dadosCliente = _db.TAB_Clientes.Find(dadosCobrancaPix.CodCliente);
                if (dadosCliente != null)
                {
                    dataCobrancePix.Cpf = dadosCliente.CPF;
                    dataCobrancePix.Cnpj = dadosCliente.CNPJ;
                    dataCobrancePix.Nome = dadosCliente.Descricao;
                }
            }

            try
            {
                retornoCobrancaPix = new Bancos(configuracaoPix).CriarCobrancaPix(dataCobrancePix);
                AtualizaTokenApiPix(dadosCobrancaPix.CodBandeira, configuracaoPix.TokenAPIPix, tokenAtual);
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return retornoCobrancaPix;
        }

        /// <summary>
        /// Refunds a charge. It first queries the charge, and only when its status is ATIVA does it
        /// ask the bank to refund the queried amount using the charge's E2eid and Txid. For any
        /// other status it returns the empty RealizarDevolucaoPixRetorno created at the start.
        /// </summary>
        public RealizarDevolucaoPixRetorno RealizarDevolucaoPix(string txId, int codBandeira)
        {
            ConsultarCobrancaPixRetorno retornoConsultaCobrancaPix = new ConsultarCobrancaPixRetorno();
            RealizarDevolucaoPixRetorno retornoDevolucaoPix = new RealizarDevolucaoPixRetorno();
            Configuracao configuracaoPix = new Configuracao();

            string tokenAtual = CarregaConfiguracaoPix(ref configuracaoPix, codBandeira);
            StatusPix status;

            try
            {
                retornoConsultaCobrancaPix = new Bancos(configuracaoPix).ConsultarCobrancaPix(txId);
                status = retornoConsultaCobrancaPix.StatusPix;
                // The token is compared and saved after the query only; a token held by the
                // configuration after the refund call is not written back.
                AtualizaTokenApiPix(codBandeira, configuracaoPix.TokenAPIPix, tokenAtual);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            if (status == StatusPix.ATIVA)
            {
                try
                {
                    retornoDevolucaoPix = new Bancos(configuracaoPix).RealizarDevolucaoPix(retornoConsultaCobrancaPix.E2eid, retornoConsultaCobrancaPix.Txid, retornoConsultaCobrancaPix.Valor);
                }
                catch (Exception ex)
                {
                    throw new Exception(ex.Message);
                }
            }

            return retornoDevolucaoPix;
        }

        /// <summary>
        /// Checks the bank's Pix credentials by loading its configuration by bank code and
        /// requesting an access token. A non-blank string from SolicitarTokenAcesso is an error
        /// message and is thrown as a business exception. The token obtained is not saved here.
        /// </summary>
        public void VerificaStatusPix(int codBancos)
        {
            Configuracao configuracaoPix = new Configuracao();

            CarregaConfiguracaoPix(ref configuracaoPix, codBancos: codBancos);

            var mensagemErro = new Jalritor.Integracoes.Bancos.Pix.Pix(configuracaoPix).SolicitarTokenAcesso();

            if (!string.IsNullOrWhiteSpace(mensagemErro))
                throw new RegraDeNegocioException(mensagemErro);
        }

        /// <summary>
        /// Fills configuracaoPix for one bank and returns the token stored in TAB_Bancos before any
        /// API call; callers keep it to compare with later. When configuracaoPix is null, a new
        /// instance is created and handed back through ref. Throws RegraDeNegocioException when no
        /// bank matches or a required certificate cannot be loaded.
        /// </summary>
        public string CarregaConfiguracaoPix(ref Configuracao configuracaoPix, int codBandeiras = 0, int codBancos = 0, Origem origem = Origem.Outros)
        {
            // Projection with defaults for nullable columns: bank number 0, QR code lifetime 1.5,
            // API version 1, intermediary NaoUtiliza and environment flag false.
            var consulta = _db.TAB_Bancos
                .Select(bc => new
                {
                    bc.Cod,
                    bc.Descricao,
                    BaseURLPix = bc.URLAPIPIX,
                    ChavePix = bc.ChavePIX,
                    ClientSecretPix = bc.ClientSecretPIX,
                    ClientIDPix = bc.ClientIDPIX,
                    TokenAPIPix = bc.TokenAPIPIX,
                    NumeroBanco = bc.NumeroBanco ?? 0,
                    bc.DeveloperApplicationKeyPix,
                    TempoDuracaoQRCodePix = bc.TempoDuracaoQRCodePix ?? 1.5M,
                    VersaoAPIPixBB = bc.VersaoAPIPixBB ?? 1,
                    TipoDeIntermediadorPagamento = bc.IntermediadorPagamento ?? TipoDeIntermediadorPagamento.NaoUtiliza,
                    bc.IntermediadorPagamentoCertificadoDigitalBytes,
                    bc.IntermediadorPagamentoSenhaCertificadoDigital,
                    bc.IntermediadorPagamentoClientID,
                    bc.IntermediadorPagamentoClientSecret,
                    bc.IntermediadorPagamentoChavePix,
                    bc.IntermediadorPagamentoUrl,
                    IntermediadorPagamentoTipoAmbiente = bc.IntermediadorPagamentoTipoAmbiente ?? false
                });

            // A brand code takes precedence over a bank code; the bank used is the one the brand
            // row links through CodBancosVinculado. With neither code above zero, the query stays
            // unfiltered and the first bank row returned is used.
            if (codBandeiras > 0)
                consulta = consulta
                    .Join(_db.TAB_BandeirasCartao, db => db.Cod, ban => ban.CodBancosVinculado, (bc, ban) => new { bc, ban })
                    .Where(bancoBandeira => bancoBandeira.ban.Cod == codBandeiras)
                    .Select(bancoBandeira => bancoBandeira.bc);
            else if (codBancos > 0)
                consulta = consulta.Where(x => x.Cod == codBancos);

            var configuracao = consulta.FirstOrDefault();

            if (configuracao == null)
                throw new RegraDeNegocioException($"Configuração não encontrada para {(codBandeiras > 0 ? "a bandeira" : (codBancos > 0 ? "o banco" : string.Empty))} em questão.");

            if (configuracaoPix == null)
                configuracaoPix = new Configuracao();

            configuracaoPix.ModoDesenvolvedor = _db.UsuarioEvvavexAdmin;
            configuracaoPix.ChavePix = configuracao.ChavePix;
            // With a ModoBank intermediary, client ID, secret, Pix key and base URL come from the
            // intermediary columns, replacing the bank's Pix key set above. The environment flag
            // picks homologation when true and production otherwise. Other types use the bank's
            // own URL and credentials and leave Ambiente untouched.
            if (configuracao.TipoDeIntermediadorPagamento == TipoDeIntermediadorPagamento.ModoBank)
            {
                configuracaoPix.ClientSecretPix = configuracao.IntermediadorPagamentoClientSecret;
                configuracaoPix.ClientIDPix = configuracao.IntermediadorPagamentoClientID;
                configuracaoPix.ChavePix = configuracao.IntermediadorPagamentoChavePix;
                configuracaoPix.BaseURLPix = configuracao.IntermediadorPagamentoUrl;

                if (configuracao.IntermediadorPagamentoTipoAmbiente == true)
                    configuracaoPix.Ambiente = Ambiente.Homologacao;
                else
                    configuracaoPix.Ambiente = Ambiente.Producao;
            }
            else
            {
                configuracaoPix.BaseURLPix = configuracao.BaseURLPix;
                configuracaoPix.ClientSecretPix = configuracao.ClientSecretPix;
                configuracaoPix.ClientIDPix = configuracao.ClientIDPix;
            }


            configuracaoPix.TokenAPIPix = configuracao.TokenAPIPix;
            configuracaoPix.DeveloperApplicationKeyPix = configuracao.DeveloperApplicationKeyPix;
            configuracaoPix.Banco = BancoHelper.PegaCodigoBancoEnumerado(configuracao.NumeroBanco);
            // Converts between the domain enum and the integration library's enum of the same name
            // through the numeric id.
            configuracaoPix.TipoDeIntermediadorPagamento = EnumHelper.RetornaEnum<Jalritor.Integracoes.IntermediadorPagamento.Entidades.TipoDeIntermediadorPagamento>(EnumHelper.RetornaIdDoEnumerado<TipoDeIntermediadorPagamento>(configuracao.TipoDeIntermediadorPagamento));
            configuracaoPix.CertificadoBytes = configuracao.IntermediadorPagamentoCertificadoDigitalBytes;
            configuracaoPix.SenhaCertificado = configuracao.IntermediadorPagamentoSenhaCertificadoDigital;

            // Any origin other than Outros takes the lifetime and deadline from the bank's active
            // webhook. Outros, or a bank with no active webhook, uses the bank's own lifetime,
            // which defaults to 1.5 when null.
            if (origem != Origem.Outros)
            {
                // When a bank has several active webhooks, only the first returned is used;
                // without one, no time limit is checked.
                var webhook = _db.TAB_BancosWebhooks.Where(web => web.CodBancos == configuracao.Cod && web.Ativo == true).FirstOrDefault();
                configuracaoPix.TempoDuracaoQRCodePix = webhook?.TempoDuracaoQRCodePixPedidosPreVenda ?? configuracao.TempoDuracaoQRCodePix;
                if (webhook != null && !string.IsNullOrWhiteSpace(webhook.HorarioLimitePix))
                {
                    // Worked example: limit "18:00", now 17:50 and webhook lifetime 15 minutes.
                    // Since 17:50 plus 15 is 18:05, past the limit, the lifetime becomes the 10
                    // minutes left. A limit string that does not parse leaves the webhook lifetime
                    // in place. The limit is always taken on today's date.
                    TimeSpan horaPix = TimeSpan.Zero;
                    if (TimeSpan.TryParse(webhook.HorarioLimitePix, out horaPix))
                    {
                        var horaAtual = DateTime.Now;
                        var horaConfig = new DateTime(horaAtual.Year, horaAtual.Month, horaAtual.Day, horaPix.Hours, horaPix.Minutes, horaPix.Seconds);

                        if (horaAtual > horaConfig) { throw new RegraDeNegocioException($"Não foi possível gerar o QRCode para pagamento Pix devido ao horário limite configurado [{webhook.HorarioLimitePix}]."); }//se a hora limite de emissão do pix for menor que a hora atual não permite emissão

                        var horaPosTempoPix = horaAtual.AddMinutes((double)webhook.TempoDuracaoQRCodePixPedidosPreVenda);//calcula a hora posterior a hora atual com o tempo de vida do pix configurado
                        if (horaPosTempoPix > horaConfig)//se a hora posterior com tempo do pix somado for maior que a hora limite, adiciona a diferença de tempo da hora limite com a hora atual ao tempo do pix para que o QRCode possa vencer na hora limite
                        {
                            var tempoDiferenca = horaConfig - horaAtual;
                            configuracaoPix.TempoDuracaoQRCodePix = (decimal)tempoDiferenca.TotalMinutes;
                        }
                    }
                }
            }
            else
            {
                configuracaoPix.TempoDuracaoQRCodePix = configuracao.TempoDuracaoQRCodePix;
            }
            configuracaoPix.VersaoAPIPixBB = EnumHelper.RetornaEnum<VersaoAPIPixBB>(configuracao.VersaoAPIPixBB);

            try
            {
                // caso grave como bloco, não use o certificado da empresa atual, use o bruto do banco. no UOL era assim.
                if (configuracao.TipoDeIntermediadorPagamento == TipoDeIntermediadorPagamento.ModoBank)
                {
                    // A missing byte array and a certificate that fails to load both end in the
                    // same not-found message.
                    if (configuracao.IntermediadorPagamentoCertificadoDigitalBytes == null)
                        throw new RegraDeNegocioException($"Certificado digital não encontrado para o banco {configuracao.Cod} - {configuracao.Descricao}");

                    X509Certificate2 cert = new Evvavex.Cryptography.X509Certificates.X509Certificate().CarregaCertificado(configuracao.IntermediadorPagamentoCertificadoDigitalBytes, configuracao.IntermediadorPagamentoSenhaCertificadoDigital);
                    if (cert == null)
                        throw new RegraDeNegocioException($"Certificado digital não encontrado para o banco {configuracao.Cod} - {configuracao.Descricao}");

                    configuracaoPix.Certificado = cert;
                }
                else
                {
                    // For bank number 748, the certificate is the first active row in
                    // TAB_BancosCertificados for this bank, loaded without a password. Every other
                    // bank uses the company's certificate with the password from TAB_Empresas,
                    // including the private key and with validity checked.
                    if (configuracao.NumeroBanco == 748)
                    {
                        var bancosCertificado = _db.TAB_BancosCertificados.Where(bc => bc.CodBancos == configuracao.Cod && bc.Ativo == true);
                        var certificadoDigital = bancosCertificado.Select(bc => bc.CertificadoDigital).FirstOrDefault();
                        if (certificadoDigital == null)
                            throw new RegraDeNegocioException($"Certificado digital não encontrado para o banco {configuracao.Cod} - {configuracao.Descricao}");

                        X509Certificate2 cert = new Evvavex.Cryptography.X509Certificates.X509Certificate().CarregaCertificado(certificadoDigital);
                        if (cert == null)
                            throw new RegraDeNegocioException($"Certificado digital não encontrado para o banco {configuracao.Cod} - {configuracao.Descricao}");

                        configuracaoPix.Certificado = cert;
                    }
                    else
                    {
                        var senha = _db.TAB_Empresas.Where(emp => emp.Cod == _codEmpresas).Select(emp => emp.SenhaCertificadoDigital).FirstOrDefault();
                        configuracaoPix.Certificado = CertificadoDigitalHelper.Retorna(_codEmpresas, senha, incluirChave: true, ignorarVerificacaoDeValidade: false);
                    }
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business exceptions are wrapped, with their text appended directly after
                // the prefix; other exceptions raised while loading a certificate pass through
                // unchanged.
                throw new RegraDeNegocioException($"Erro ao recuperar certificado.{ex.Message}");
            }

            // This is the token from the bank row even when the other credentials came from an
            // intermediary.
            return configuracao.TokenAPIPix;
        }

        /// <summary>
        /// Returns the bank linked to a card brand, or 0 when the brand does not exist or has no
        /// linked bank.
        /// </summary>
        public int PegaBancoDaBandeira(int codBandeira)
        {
            return _db.TAB_BandeirasCartao.Where(ban => ban.Cod == codBandeira).Select(ban => ban.CodBancosVinculado ?? 0).FirstOrDefault();
        }

        /// <summary>
        /// Persists tokenNovo on the bank linked to codBandeira when it differs from tokenAtual.
        /// The comparison is ordinal and case-sensitive.
        /// </summary>
        public void AtualizaTokenApiPix(int codBandeira, string tokenNovo, string tokenAtual)
        {
            if (!tokenNovo.Equals(tokenAtual))//caso o token obtido no carrega configuração e o token que voltar na integração for diferente, atualiza o banco com o novo
            {
                var codBancos = PegaBancoDaBandeira(codBandeira);
                var configuracaoBanco = _db.TAB_Bancos.Find(codBancos);
                configuracaoBanco.TokenAPIPIX = tokenNovo;
                // Only the TokenAPIPIX column is flagged as modified, but SaveChanges commits
                // every pending change tracked by the shared context, including any made by the
                // caller on a context passed in.
                _db.Entry(configuracaoBanco).Property(x => x.TokenAPIPIX).IsModified = true;
                _db.SaveChanges();
            }
        }


    }
}
