/*
 * Validates and adjusts the failure-notification settings of the Botrix routine configuration and
 * writes an audit entry keyed by Cod. On insert and update AjustarCampos runs before
 * ValidarCampos. It turns a zero user key into null and, when NaoEnviarAvisoFalha is set, clears
 * the e-mail and message options so the checks that follow cannot fail on them. Problems are
 * collected in _inconformidades, while cancel and delete throw RegraDeNegocioException instead.
 * The entity owns a collection of TAB_RotinasAutomaticasBotrixConjuntoDados rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Evvavex.Util;

    public class TAB_RotinasAutomaticasBotrix : EntidadeRN, IEntidade
    {
        public TAB_RotinasAutomaticasBotrix()
        {
            // Starts the child data-set collection empty so code that adds to it never meets null.
            this.TAB_RotinasAutomaticasBotrixConjuntoDados = new HashSet<TAB_RotinasAutomaticasBotrixConjuntoDados>();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Token { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public Nullable<int> CodUsuariosMensagemFalha { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasBotrixConjuntoDados> TAB_RotinasAutomaticasBotrixConjuntoDados { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // Both the audit text and its key use Cod, under the ConfiguracaoBotrix module name
            // that the data-set entity also uses.
            new Auditoria(_db).Gravar(auditoriaAcao,
                $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Configuração do Botrix [{this.Cod}]",
                "ConfiguracaoBotrix", this.Cod.ToString());
        }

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
            // Cancel is rejected by throwing rather than by adding an inconformity, so the caller
            // receives an exception instead of a validation list.
            throw new RegraDeNegocioException("Método cancelar não implementado.");
        }

        protected override void ValidarAoExcluir()
        {
            throw new RegraDeNegocioException("Método excluir não implementado.");
        }

        private void AjustarCampos()
        {
            // Turns 0 into null so that an unselected user is stored as no user. When
            // NaoEnviarAvisoFalha is set, the key is nulled anyway below.
            if ((this.CodUsuariosMensagemFalha == 0))
                this.CodUsuariosMensagemFalha = null;

            // Opting out overrides the other choices. With NaoEnviarAvisoFalha true, both send
            // flags become false, so ValidarCampos raises no e-mail error, no user error and no
            // missing-option error.
            if (this.NaoEnviarAvisoFalha)
            {
                this.EnviarEmailFalha = false;
                this.EnviarMensagemFalha = false;
                this.EmailFalha = string.Empty;
                this.CodUsuariosMensagemFalha = null;
            }
        }

        private void ValidarCampos()
        {
            // The e-mail text and its 200-character limit are checked only when e-mail
            // notification is chosen. When it is off, any EmailFalha content is not validated.
            if (this.EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(this.EmailFalha))
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasCancelamentoDocumentos>(x => x.EmailFalha)));

                if (this.EmailFalha?.Length > 200)
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasCancelamentoDocumentos>(x => x.EmailFalha)));
            }

            // After AjustarCampos a zero user key is already null, so this check covers a message
            // option chosen with no user selected.
            if (this.EnviarMensagemFalha && ConversorHelper.Int(this.CodUsuariosMensagemFalha) == 0)
                _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasCancelamentoDocumentos>(x => x.CodUsuariosMensagemFalha)));

            // At least one of the three flags must be true. Example: all three false gives this
            // error, while NaoEnviarAvisoFalha alone passes. The key is the literal AvisoFalha
            // because the rule spans three properties.
            if (!this.NaoEnviarAvisoFalha && !this.EnviarEmailFalha && !this.EnviarMensagemFalha)
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
        }
    }
}
