/*
 * Holds one automatic financial-alert configuration as a database entity and checks it before it
 * is saved or deleted. A caller passes the validation kind and the database context to Validar,
 * which stores both and runs the base validation. The base validation then reaches the ValidarAo
 * overrides. On insert or update, fields are normalized first, then checked for a clashing
 * configuration, then checked field by field, each problem being appended to _inconformidades. On
 * delete, the child company and title-status rows are removed through the same context. An audit
 * entry keyed by Cod is written after validation.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq;
    using Evvavex.Util;
    using System.Linq.Expressions;

    public class TAB_RotinasAutomaticasAlertaFinanceiro : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Both fields must be set before Validar() runs, because the overrides read _db for
            // the duplicate query, the company count and the SMS provider lookup.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
            // The audit text says Excluiu when auditoriaAcao is the delete action and Gravou
            // otherwise, and Cod is used both in the text and as the key.
            new Auditoria(_db)
                .Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Configuração de Alerta Financeiro [{this.Cod.ToString()}]",
                "ConfiguracaoAlertaFinanceiro", this.Cod.ToString());

        }

        protected override void ValidarAoIncluir()
        {
            // Normalizing comes first, so that the duplicate check sees a null company list
            // instead of an empty one and the field checks see cleared failure-warning fields.
            AjustarCampos();
            ValidarRegistroDuplicado();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            // Runs the same three steps in the same order as ValidarAoIncluir, so inserts and
            // updates follow identical rules.
            AjustarCampos();
            ValidarRegistroDuplicado();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // Deletion only detaches child rows and adds no inconformidades.
            this.RemoveRegistrosEstrangeiros();
        }

        private void AjustarCampos()
        {
            // The ?. makes a null collection compare unequal to 0, so it stays null; an empty one
            // becomes null, and from here on null means no companies selected.
            if (this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas?.Count == 0)
                this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas = null;

            // A zero code is treated the same as no code, so the optional foreign keys hold either
            // null or a real value.
            if ((this.CodUsuariosMensagemFalha ?? 0) == 0)
                this.CodUsuariosMensagemFalha = null;

            // With NaoEnviarAvisoFalha set, both failure channels are switched off and their data
            // cleared, so ValidarCampos skips the e-mail and message checks for them.
            if (this.NaoEnviarAvisoFalha)
            {
                this.EnviarEmailFalha = false;
                this.EnviarMensagemFalha = false;
                this.EmailFalha = string.Empty;
                this.CodUsuariosMensagemFalha = null;
            }

            if ((this.CodConfiguradorProvedores ?? 0) == 0)
                this.CodConfiguradorProvedores = null;

            if ((this.CodTemplatesMensagens ?? 0) == 0)
                this.CodTemplatesMensagens = null;

        }

        private void ValidarCampos()
        {
            // HorarioEnvio holds several times joined by '|', so "08:00|14:30" yields two entries
            // that are checked one by one.
            List<string> horariosEnvio = HorarioEnvio.Split('|').ToList();

            // A missing or blank Descricao, AssuntoEmail or EmailFalha is reported as not informed.
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.Descricao)));
            else if (Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.Descricao)));

            // The 100-character limit applies to the whole joined string, not to each time.
            if (HorarioEnvio.Length > 100)
                _inconformidades.Add(new RegraInvalida("Horário informado não pode conter mais de 100 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.HorarioEnvio)));

            foreach (string item in horariosEnvio)
            {
                // FormatHelper.Hora is asked for hour:minute form, and a blank result marks the
                // entry as invalid; an entry is reported once for each bad time.
                string horario = FormatHelper.Hora(item, FormatHelper.FormatHoraMinuto.HORA_MINUTO);

                if (string.IsNullOrWhiteSpace(horario))
                    _inconformidades.Add(new RegraInvalida("Horário informado está em um formato inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.HorarioEnvio)));
            }

            // Only Email and SMS have rules here; any other FormaEnvio value adds no check in this
            // switch.
            switch (this.FormaEnvio)
            {
                case FormaEnvioAlertaFinanceiro.Email:
                    if (string.IsNullOrWhiteSpace(AssuntoEmail))
                        _inconformidades.Add(new RegraInvalida("Assunto do e-mail não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.AssuntoEmail)));
                    else if (AssuntoEmail.Length > 100)
                        _inconformidades.Add(new RegraInvalida("Assunto do e-mail não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.AssuntoEmail)));
                    break;
                case FormaEnvioAlertaFinanceiro.SMS:
                    // Zero stands for no provider, which AjustarCampos has already turned into
                    // null.
                    int codProvedor = ConversorHelper.Int(CodConfiguradorProvedores);

                    if (codProvedor == 0)
                        _inconformidades.Add(new RegraInvalida("Provedor não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.CodConfiguradorProvedores)));
                    else
                    {
                        // The provider record is read through _db to learn its type and its
                        // long-SMS setting.
                        TAB_ConfiguradorProvedores provedorSms = new PesquisarConfiguracaoProvedores(_db).Pesquisar(codProvedor);

                        switch (provedorSms.TipoProvedor)
                        {
                            case Jalritor.Util.TipoProvedor.TotalVoice:
                                // For TotalVoice, the estimated text length may not go past 160
                                // characters.
                                if (RetornaTamanhoTextoEnvioSms() > 160)
                                    _inconformidades.Add(new RegraInvalida("Texto não pode conter mais que 160 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.TextoEnvio)));
                                break;
                            case Jalritor.Util.TipoProvedor.SMS_Barato:
                                // For SMS_Barato, the 160 limit applies only when the provider has
                                // long SMS switched off; other provider types get no length check.
                                if (!provedorSms.HabilitarEnvioSMSLongo && RetornaTamanhoTextoEnvioSms() > 160)
                                    _inconformidades.Add(new RegraInvalida("Texto não pode conter mais que 160 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.TextoEnvio)));
                                break;
                        }
                    }

                    break;
            }

            // The address is required only when failure e-mails are switched on, and the whole
            // string, which may list several addresses, is limited to 200 characters.
            if (this.EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(EmailFalha))
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.EmailFalha)));
                else if (EmailFalha.Length > 200)
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.EmailFalha)));
            }

            if (this.EnviarMensagemFalha)
            {
                if (ConversorHelper.Int(CodUsuariosMensagemFalha) == 0)
                    _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.CodUsuariosMensagemFalha)));

                // A phone number is also required for message warnings, but only when the alert
                // itself goes out by SMS, and it must pass ValidacoesHelper.ValidaTelefone, whose
                // non-blank return is used as the error text.
                if (this.FormaEnvio == FormaEnvioAlertaFinanceiro.SMS)
                {
                    if (string.IsNullOrWhiteSpace(TelefoneMensagemFalha))
                        _inconformidades.Add(new RegraInvalida("Telefone não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.TelefoneMensagemFalha)));
                    else
                    {
                        string telefoneInvalido = ValidacoesHelper.ValidaTelefone(TelefoneMensagemFalha);

                        if (!string.IsNullOrWhiteSpace(telefoneInvalido))
                            _inconformidades.Add(new RegraInvalida(telefoneInvalido, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.TelefoneMensagemFalha)));
                    }
                }
            }

            // At least one failure-warning choice must be made; the error is keyed to the name
            // "AvisoFalha" instead of a property.
            if ((!this.NaoEnviarAvisoFalha) && (!this.EnviarEmailFalha) && (!this.EnviarMensagemFalha))
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
        }

        private void ValidarRegistroDuplicado()
        {
            // Finds other configurations with the same days, analysis type, analysis date type and
            // send form, projecting each one to its Cod and its list of company codes.
            var configuracoesAlertas = _db.TAB_RotinasAutomaticasAlertaFinanceiro
                .Where(af => af.Cod != this.Cod
                && af.NumeroDias == this.NumeroDias
                && af.TipoAnalise == this.TipoAnalise
                && af.TipoAnaliseData == this.TipoAnaliseData
                && af.FormaEnvio == this.FormaEnvio)
                .Select(af => new MV_RotinasAutomaticasAlertaFinanceiroEmpresas()
                {
                    Cod = af.Cod,
                    CodEmpresas = af.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(afe => afe.CodEmpresas).ToList()
                });

            if (configuracoesAlertas.Count() > 0)
            {
                // A null company list, which is what an empty one becomes after AjustarCampos, is
                // read as no companies.
                List<int> codEmpresasAtual = this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas != null ? this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(x => x.CodEmpresas).ToList() : new List<int>();

                // This is the number of companies that Permissao returns for the current user; a
                // configuration holding exactly that many is treated as covering all companies.
                int quantidadeEmpresasUsuario = new Permissao(_db).QueryEmpresas().Count();
                List<MV_RotinasAutomaticasAlertaFinanceiroEmpresas> listaDados = configuracoesAlertas.ToList();

                bool possuiConfiguracaoComTodasEmpresas = listaDados.Where(x => x.CodEmpresas.Count == quantidadeEmpresasUsuario).Count() > 0;
                bool possuiConfiguracaoSemEmpresas = listaDados.Where(x => x.CodEmpresas.Count == 0).Count() > 0;
                bool validaListaEmpresas = listaDados.Where(x => x.CodEmpresas.Any(y => codEmpresasAtual.Any(z => y.Equals(z)))).Count() > 0 || listaDados.Where(x => x.CodEmpresas.Count == 0).Count() > 0 || (possuiConfiguracaoComTodasEmpresas && quantidadeEmpresasUsuario == codEmpresasAtual.Count);
                bool validaListaEmpresasVazia = listaDados.Where(x => x.CodEmpresas.Count == 0).Count() > 0 && codEmpresasAtual.Count == 0;

                // Taken together, a clash is reported when any matching configuration shares a
                // company with this one, has no companies, or has as many companies as the user
                // can see. Example: with 5 visible companies and another match holding {1,2}, this
                // record with {3} passes, but this record with {2} is rejected.
                if (validaListaEmpresas || validaListaEmpresasVazia || possuiConfiguracaoComTodasEmpresas || possuiConfiguracaoSemEmpresas)
                {
                    // The first three entries carry empty messages and only flag the related
                    // fields; the text is given once, on TipoAnalise.
                    _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiroEmpresas>(x => x.CodEmpresas)));

                    _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.NumeroDias)));
                    _inconformidades.Add(new RegraInvalida("", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.FormaEnvio)));
                    _inconformidades.Add(new RegraInvalida("Já existe uma configuração de alerta financeiro para as mesmas informações.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasAlertaFinanceiro>(x => x.TipoAnalise)));
                }
            }
        }

        /// <summary>
        /// Removes only the company rows and the title-status rows, and only when the collections
        /// are loaded (not null).
        /// </summary>
        private void RemoveRegistrosEstrangeiros()
        {
            if (this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas != null)
                _db.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.RemoveRange(this.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas);

            if (this.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao != null)
                _db.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao.RemoveRange(this.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao);
        }

        /// <summary>
        /// Estimates the SMS length by swapping each placeholder for a fixed run of spaces and
        /// dropping the repeat markers. Example: "Vence em [dias_para_o_Vencimento] dias" becomes 9
        /// + 2 + 5 = 16 characters, and "[repetir_inicio]Pague[repetir_fim]" counts as 5.
        /// </summary>
        private int RetornaTamanhoTextoEnvioSms()
        {
            string textoFinalEnvio = TextoEnvio.Replace("[emp_Descricao]", "               ")
                                               .Replace("[cli_Descricao]", "                    ")
                                               .Replace("[dias_para_o_Vencimento]", "  ")
                                               .Replace("[data_vencimento]", "          ")
                                               .Replace("[data_programacao]", "          ")
                                               .Replace("[sequencial_titulo]", "  ")
                                               .Replace("[numero_titulo]", "      ")
                                               .Replace("[linha_digitavel]", "                                                ")
                                               .Replace("[valor]", "        ")
                                               .Replace("[repetir_inicio]", "")
                                               .Replace("[repetir_fim]", "");
            return textoFinalEnvio.Length;
        }

        /// <summary>
        /// Two child collections start empty, but the company collection is left unset, which is
        /// why the code above tests it for null.
        /// </summary>
        public TAB_RotinasAutomaticasAlertaFinanceiro()
        {
            this.TAB_RotinasAutomaticasAlertaFinanceiroDePara = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiroDePara>();
            this.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao>();
        }

        /// <summary>
        /// The key is generated by the database; a new record's Cod is still its default value when
        /// ValidarRegistroDuplicado compares against it.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string AssuntoEmail { get; set; }
        /// <summary>
        /// Optional user to warn about failures; zero is normalized to null.
        /// </summary>
        public int? CodUsuariosMensagemFalha { get; set; }
        public int? CodTemplatesMensagens { get; set; }
        public string Descricao { get; set; }
        public bool EnviarBoletos { get; set; }
        public bool EnviarOrdemEntrega { get; set; }
        public bool? EnviarNotaFiscal { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public bool? GravarHistoricoCobrancaTitulo { get; set; }
        /// <summary>
        /// One or more hour:minute times joined by '|', limited to 100 characters in all.
        /// </summary>
        public string HorarioEnvio { get; set; }
        /// <summary>
        /// When true, overrides both failure-warning flags and clears their data in AjustarCampos.
        /// </summary>
        public bool NaoEnviarAvisoFalha { get; set; }
        public int NumeroDias { get; set; }
        public TipoAnaliseDataAlertaFinanceiro TipoAnaliseData { get; set; }
        public TipoAnaliseAlertaFinanceiro TipoAnalise { get; set; }
        public string TextoEnvio { get; set; }
        public TipoFiltroBoleto TipoFiltroBoleto { get; set; }
        public FormaEnvioAlertaFinanceiro FormaEnvio { get; set; }
        public int? CodConfiguradorProvedores { get; set; }
        /// <summary>
        /// Used only when message warnings are on and FormaEnvio is SMS.
        /// </summary>
        public string TelefoneMensagemFalha { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_ConfiguradorProvedores TAB_ConfiguradorProvedores { get; set; }
        public virtual TAB_TemplatesMensagens TAB_TemplatesMensagens { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiroDePara> TAB_RotinasAutomaticasAlertaFinanceiroDePara { get; set; }
        /// <summary>
        /// May be null; a null or empty set means no companies were chosen, which the duplicate
        /// check treats as clashing with any matching configuration.
        /// </summary>
        public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiroEmpresas> TAB_RotinasAutomaticasAlertaFinanceiroEmpresas { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao> TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao { get; set; }
    }
}
