/*
 * Configures a scheduled routine with credentials, filters, a base date and failure notices, and
 * checks it before saving. Validar(tipo, db) stores the type and the context, runs the inherited
 * validation and writes an Auditoria entry naming the routine by Cod and Descricao. Insert and
 * update both run AjustarCampos before ValidarCampos, so the notice fields are already normalized
 * when they are checked. Turning NaoEnviarAvisoFalha on clears every other notice option. Text
 * fields are limited to 100 characters, the failure e-mail to 200, and the cron expression must
 * pass the Evvavex.Crontab check.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Transactions;
    using Jalritor.Util;
    using Evvavex.Util;
    using Jalritor.Util.UI;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Evvavex.Crontab;
    using Evvavex.RegrasPromocoes;

    public class TAB_RotinasAutomaticasEnvioXmlAcode : EntidadeRN, IEntidade
    {
        public TAB_RotinasAutomaticasEnvioXmlAcode()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// Stored as text and only validated here, never parsed. It must be non-blank, at most 100
        /// characters and accepted by ValidaExpressaoCron.
        /// </summary>
        public string ExpressaoCrontab { get; set; }
        /// <summary>
        /// When true, AjustarCampos overrides EnviarEmailFalha, EnviarMensagemFalha, EmailFalha and
        /// CodUsuariosMensagemFalha.
        /// </summary>
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public string Login { get; set; }
        public string Senha { get; set; }
        public string ApiKey { get; set; }
        public DateTime? ExpiracaoApiKey { get; set; }
        /// <summary>
        /// Held as strings, not foreign keys; no format is checked for these three here.
        /// </summary>
        public string CodEmpresas { get; set; }
        public string CodClientes { get; set; }
        public string CodNaturezaOperacao { get; set; }
        /// <summary>
        /// Required: both null and MinValue fail validation.
        /// </summary>
        public DateTime? DataBaseEnvio { get; set; }
        public DateTime? DataUltimaExecucao { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // Example: deleting routine 5 "Diário" logs "Excluiu Rotina de Envio de XML Acode [5 -
            // Diário]"; any other action logs "Gravou".
            new Auditoria(_db).Gravar(
                auditoriaAcao, 
                $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Rotina de Envio de XML Acode [{Cod} - {Descricao}]",
                "RotinaEnvioXMLAcode", Cod.ToString(), string.Empty);
        }

        #region Métodos Validar

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // A user code of 0 is stored as null, so a foreign key of 0 is never saved.
            if (CodUsuariosMensagemFalha == 0)
                CodUsuariosMensagemFalha = default(int?);

            // Runs before ValidarCampos, so a routine with notices disabled can never fail the
            // e-mail or user checks.
            if (NaoEnviarAvisoFalha)
            {
                EnviarEmailFalha = false;
                EnviarMensagemFalha = false;
                EmailFalha = String.Empty;
                CodUsuariosMensagemFalha = default(int?);
            }
        }

        private void ValidarCampos()
        {
            // The else-if chains report at most one problem per field: first a missing value, then
            // its length.
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.Descricao)));
            else if (Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição informada não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.Descricao)));

            // The cron syntax is checked only once the value is non-blank and within 100
            // characters, so ValidaExpressaoCron never receives an empty or overlong string.
            if (string.IsNullOrWhiteSpace(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.ExpressaoCrontab)));
            else if (ExpressaoCrontab.Length > 100)
                _inconformidades.Add(new RegraInvalida("Expressão Crontab informada não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.ExpressaoCrontab)));
            else if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.ExpressaoCrontab)));

            if (DataBaseEnvio == null || DataBaseEnvio == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data Base não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.DataBaseEnvio)));

            if (string.IsNullOrWhiteSpace(Login))
                _inconformidades.Add(new RegraInvalida("Login não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.Login)));
            else if (Login.Length > 100)
                _inconformidades.Add(new RegraInvalida("Login informado não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.Login)));

            // Only presence and length are checked; the value is kept exactly as given.
            if (string.IsNullOrWhiteSpace(Senha))
                _inconformidades.Add(new RegraInvalida("Senha não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.Senha)));
            else if (Senha.Length > 100)
                _inconformidades.Add(new RegraInvalida("Senha informada não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.Senha)));

            // The e-mail checks run only when e-mail notice is on. The 200-character limit applies
            // to the whole string, which the message allows to hold more than one address.
            if (EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(EmailFalha))
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.EmailFalha)));
                else if (EmailFalha.Length > 200)
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.EmailFalha)));
            }

            // Compares the Int() conversion of the nullable code with 0 to detect that no user was
            // chosen for message notices.
            if (EnviarMensagemFalha && CodUsuariosMensagemFalha.Int() == 0)
                _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioXmlAcode>(x => x.CodUsuariosMensagemFalha)));

            // At least one choice is required. Because AjustarCampos clears the other two when
            // NaoEnviarAvisoFalha is true, that flag alone satisfies this rule. The error is
            // tagged with the literal "AvisoFalha", which names no single property.
            if (!NaoEnviarAvisoFalha && !EnviarEmailFalha && !EnviarMensagemFalha)
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
        }
        #endregion
    }
}
