/*
 * Validates and audits a scheduled message-sending routine before it is saved or deleted. Validar
 * stores the validation type and data context in inherited fields and calls the inherited
 * Validar(), and the overridden hooks below read that context. After that an audit entry is
 * written whose text says "Excluiu" or "Gravou". Inclusion and update first normalize fields in
 * AjustarCampos and then collect rule breaks in ValidarCampos, so the checks see the normalized
 * values. Deletion removes the De-Para and natureza-de-operação child rows from the context, and
 * SMS checks read the provider configuration through PesquisarConfiguracaoProvedores.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasEnvioMensagens : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Both fields must be set before Validar() runs, because the hooks use _db for the
            // provider lookup and for removing child rows.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // The action word follows auditoriaAcao: "Excluiu" for a deletion and "Gravou" for
            // anything else. Cod is used both in the text and as the audited key.
            new Auditoria(_db).Gravar(
                auditoriaAcao,
                string.Format("{0} Configuração de Rotina Automática de Envio de Mensagens [{1}]",
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                    Cod.ToString()),
                "ConfiguracaoEnvioMensagens",
                Cod.ToString(),
                string.Empty,
                false);
        }

        protected override void ValidarAoIncluir()
        {
            // Normalizing first matters. For example, once NaoEnviarAvisoFalha has cleared both
            // alert flags, ValidarCampos skips the failure e-mail and failure user checks.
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
            RemoveRegistrosEstrangeiros();
        }

        private void AjustarCampos()
        {
            // A same-day send has no day offset, so Dias is forced to 0 whatever was entered.
            if (DiaEnvio == DiaEnvio.NoDia)
                Dias = 0;

            // A 0 code for an optional reference is stored as null, so the row holds no reference
            // instead of code 0. The provider and template codes below are handled the same way.
            if (CodUsuariosMensagemFalha == 0)
                CodUsuariosMensagemFalha = null;

            // Opting out of failure alerts wipes every alert setting, so no alert e-mails or user
            // code are kept alongside the opt-out.
            if (NaoEnviarAvisoFalha)
            {
                EnviarEmailFalha = false;
                EnviarMensagemFalha = false;
                EmailFalha = string.Empty;
                CodUsuariosMensagemFalha = null;
            }

            if (CodConfiguradorProvedores == 0)
                CodConfiguradorProvedores = null;

            if (CodTemplatesMensagens == 0)
                CodTemplatesMensagens = null;
        }

        /// <summary>
        /// Each broken rule adds a RegraInvalida to _inconformidades, naming the property it
        /// belongs to. Checking continues after a failure, so one pass can collect several
        /// problems.
        /// </summary>
        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.Descricao)));
            else if (Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 100 caracteres.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.Descricao)));

            // The cron syntax check through Evvavex.Crontab runs only when the expression is
            // present and at most 100 characters long.
            if (string.IsNullOrWhiteSpace(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.ExpressaoCrontab)));
            else if (ExpressaoCrontab.Length > 100)
                _inconformidades.Add(new RegraInvalida("Expressão Crontab não deve conter mais que 100 caracteres.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.ExpressaoCrontab)));
            else if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab inválida.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.ExpressaoCrontab)));

            // ConversorHelper.Int turns the enum into its number, so a TipoRotina left at 0 is
            // reported as not given.
            if (ConversorHelper.Int(TipoRotina) == 0)
                _inconformidades.Add(new RegraInvalida("Tipo de Rotina não informado.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.TipoRotina)));

            switch (TipoRotina)
            {
                case TipoRotinaEnvioMensagens.MensagemAniversariantes:
                    // Only the before and after modes use a day count; for NoDia, AjustarCampos
                    // has already set Dias to 0.
                    if (DiaEnvio == DiaEnvio.DiasAntes || DiaEnvio == DiaEnvio.DiasDepois)
                    {
                        if (string.IsNullOrWhiteSpace(Dias.ToString()))
                            _inconformidades.Add(new RegraInvalida("Dias de Envio não informados.",
                                ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.Dias)));
                    }
                    break;
                case TipoRotinaEnvioMensagens.MensagemClientesSemVendas:
                    if (string.IsNullOrWhiteSpace(DiasAnalise.ToString()))
                        _inconformidades.Add(new RegraInvalida("Dias para Análise não informados.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.DiasAnalise)));
                    break;
                case TipoRotinaEnvioMensagens.MensagemClientesComVendas:
                    if (string.IsNullOrWhiteSpace(DiasAnalise.ToString()))
                        _inconformidades.Add(new RegraInvalida("Dias para Análise não informados.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.DiasAnalise)));
                    break;
            }            

            // Only Email and SMS have checks here; any other FormaEnvio passes this switch without
            // errors.
            switch (FormaEnvio)
            {
                case FormaEnvioMensagens.Email:
                    if (string.IsNullOrWhiteSpace(AssuntoEmail))
                        _inconformidades.Add(new RegraInvalida("Assunto do e-mail não informado.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.AssuntoEmail)));
                    else if (AssuntoEmail.Length > 100)
                        _inconformidades.Add(new RegraInvalida("Assunto do e-mail não pode conter mais de 100 caracteres.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.AssuntoEmail)));
                    break;
                case FormaEnvioMensagens.SMS:
                    var codConfiguradorProvedor = ConversorHelper.Int(CodConfiguradorProvedores);
                    if (codConfiguradorProvedor == 0)
                        _inconformidades.Add(new RegraInvalida("Provedor não informado.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.CodConfiguradorProvedores)));
                    else
                    {
                        // Loads the chosen provider's configuration from the same context. Its
                        // TipoProvedor decides which SMS length rule applies.
                        var configuradorProvedor = new PesquisarConfiguracaoProvedores(_db).Pesquisar(codConfiguradorProvedor);
                        switch (configuradorProvedor.TipoProvedor)
                        {
                            case Jalritor.Util.TipoProvedor.Gateway:
                                // A gateway provider always limits the text to 160 characters,
                                // measured after tag expansion by RetornaTamanhoTextoEnvioSms.
                                if (RetornaTamanhoTextoEnvioSms() > 160)
                                    _inconformidades.Add(new RegraInvalida("Texto não pode conter mais que 160 caracteres.",
                                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.TextoEnvio)));
                                break;
                            case Jalritor.Util.TipoProvedor.Protocolo:
                                // A protocol provider enforces the 160 limit only when long SMS
                                // sending is turned off in its configuration. Other provider types
                                // get no length check at all.
                                if (!configuradorProvedor.HabilitarEnvioSMSLongo && RetornaTamanhoTextoEnvioSms() > 160)
                                    _inconformidades.Add(new RegraInvalida("Texto não pode conter mais que 160 caracteres.",
                                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.TextoEnvio)));
                                break;
                        }
                    }
                    break;
            }

            // Failure e-mail addresses are kept as one string, limited to 200 characters in total.
            if (EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(EmailFalha))
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.EmailFalha)));
                else if (EmailFalha.Length > 200)
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.EmailFalha)));
            }
            if (EnviarMensagemFalha)
            {
                // A user to notify is required whenever failure messages are on. When FormaEnvio
                // is SMS, a valid phone is required as well.
                if (ConversorHelper.Int(CodUsuariosMensagemFalha) == 0)
                    _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.CodUsuariosMensagemFalha)));
                if (FormaEnvio == FormaEnvioMensagens.SMS)
                {
                    if (string.IsNullOrWhiteSpace(TelefoneMensagemFalha))
                        _inconformidades.Add(new RegraInvalida("Telefone não informado.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.TelefoneMensagemFalha)));
                    else
                    {
                        // The helper returns an error text rather than a flag. A non-blank result
                        // becomes the message, attached to TelefoneMensagemFalha.
                        var mensagemTelefone = ValidacoesHelper.ValidaTelefone(TelefoneMensagemFalha);
                        if (!string.IsNullOrWhiteSpace(mensagemTelefone))
                            _inconformidades.Add(new RegraInvalida(mensagemTelefone,
                                ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioMensagens>(x => x.TelefoneMensagemFalha)));
                    }
                }
            }

            // At least one choice is required: opting out, failure e-mail or failure message.
            // After AjustarCampos, an opt-out leaves only NaoEnviarAvisoFalha true, which
            // satisfies this check.
            if (!NaoEnviarAvisoFalha && !EnviarEmailFalha && !EnviarMensagemFalha)
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.",
                        "AvisoFalha"));
        }

        /// <summary>
        /// Runs on deletion and marks the routine's De-Para and natureza-de-operação rows for
        /// removal in _db, so they are removed along with the routine. A null collection is
        /// skipped.
        /// </summary>
        private void RemoveRegistrosEstrangeiros()
        {
            if (TAB_RotinasAutomaticasEnvioMensagensDePara != null)
                _db.TAB_RotinasAutomaticasEnvioMensagensDePara.RemoveRange(TAB_RotinasAutomaticasEnvioMensagensDePara);

            if (TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes != null)
                _db.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes.RemoveRange(TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes);
        }

        /// <summary>
        /// Measures the SMS text with each [cli_Descricao] tag counted as 20 characters, the most a
        /// customer tag can take, while other tags count as typed. Example: "Olá [cli_Descricao]!"
        /// is 20 characters as typed; the 15-character tag becomes 20 spaces, so the measured
        /// length is 25.
        /// </summary>
        private int RetornaTamanhoTextoEnvioSms()
        {
            // 20 é o tamanho máximo que uma tag de cliente pode utilizar
            var textoEnvio = TextoEnvio.Replace("[cli_Descricao]", "                    ");
            return textoEnvio.Length;
        }

        /// <summary>
        /// Identity column, so the value is generated by the database rather than set in this code.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int? CodConfiguradorProvedores { get; set; }

        public int? CodTemplatesMensagens { get; set; }

        public int? CodUsuariosMensagemFalha { get; set; }

        public string AssuntoEmail { get; set; }

        public byte[] Arquivo { get; set; }

        public string DescricaoArquivo { get; set; }

        public string Descricao { get; set; }

        /// <summary>
        /// Day offset used by DiaEnvio's before and after modes; it is forced to 0 for NoDia.
        /// </summary>
        public int Dias { get; set; }

        public DiaEnvio DiaEnvio { get; set; }

        /// <summary>
        /// Analysis period, checked for the clients-with-sales and clients-without-sales routine
        /// types.
        /// </summary>
        public int DiasAnalise { get; set; }

        public string ExpressaoCrontab { get; set; }

        public string EmailFalha { get; set; }

        public bool EnviarEmailFalha { get; set; }

        public bool EnviarMensagemFalha { get; set; }

        public FormaEnvioMensagens FormaEnvio { get; set; }

        /// <summary>
        /// When true, AjustarCampos clears both alert flags, EmailFalha and
        /// CodUsuariosMensagemFalha before validation.
        /// </summary>
        public bool NaoEnviarAvisoFalha { get; set; }

        /// <summary>
        /// Message body. For SMS, its length is measured by RetornaTamanhoTextoEnvioSms, with
        /// customer tags expanded.
        /// </summary>
        public string TextoEnvio { get; set; }

        /// <summary>
        /// Checked only when failure messages are on and FormaEnvio is SMS.
        /// </summary>
        public string TelefoneMensagemFalha { get; set; }

        public TipoRotinaEnvioMensagens TipoRotina { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        public virtual TAB_ConfiguradorProvedores TAB_ConfiguradorProvedores { get; set; }

        public virtual TAB_TemplatesMensagens TAB_TemplatesMensagens { get; set; }

        /// <summary>
        /// Together with the De-Para collection below, these rows are removed from the context by
        /// RemoveRegistrosEstrangeiros when this routine is deleted.
        /// </summary>
        public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes> TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes { get; set; }

        public virtual ICollection<TAB_RotinasAutomaticasEnvioMensagensDePara> TAB_RotinasAutomaticasEnvioMensagensDePara { get; set; }
    }
}
