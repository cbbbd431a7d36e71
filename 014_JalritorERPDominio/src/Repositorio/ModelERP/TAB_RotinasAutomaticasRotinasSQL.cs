/*
 * Describes a SQL statement that runs on a crontab schedule, and how its failures are reported: by
 * e-mail, by a message to a user, or not at all. Validar stores the validation type and context,
 * runs base.Validar and then writes an audit entry keyed by Cod. On include and update,
 * AjustarCampos normalizes the failure settings first. ValidarCampos then checks lengths, the cron
 * syntax and that a failure-notice choice was made. Cancel and delete add no checks.
 */
using Evvavex.Crontab;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasRotinasSQL : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;

            base.Validar();

            var auditoria = new Auditoria(_db);
            // The audit text pairs Cod with Descricao under "RotinasSQL".
            auditoria.Gravar(this.auditoriaAcao, $"{(this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Rotina SQL [{this.Cod.ToString()} - {this.Descricao}]", "RotinasSQL", this.Cod.ToString());
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string SQLExecutar { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        protected override void ValidarAoIncluir()
        {
            // AjustarCampos must run first. When NaoEnviarAvisoFalha is set, it clears the e-mail
            // and message flags, so ValidarCampos then skips their required-field checks.
            this.AjustarCampos();
            this.ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
            return;
        }

        protected override void ValidarAoExcluir()
        {
            return;
        }

        private void AjustarCampos()
        {
            // A user code of 0 is stored as null, so no reference to a user with Cod 0 is saved.
            if ((this.CodUsuariosMensagemFalha ?? 0) == 0)
                this.CodUsuariosMensagemFalha = null;

            // Opting out of failure notices wipes every other notice setting, even ones that were
            // filled in.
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
            // The description is required and limited to 100 characters. Because of the else-if, a
            // blank value gets only the first message.
            if (string.IsNullOrWhiteSpace(this.Descricao))
                this._inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.Descricao)));
            else if (this.Descricao.Length > 100)
                this._inconformidades.Add(new RegraInvalida("Descrição informada não pode conter mais de 100 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.Descricao)));

            // ValidaExpressaoCron parses the expression only when it is present and within 100
            // characters, so each problem yields at most one message.
            if (string.IsNullOrWhiteSpace(this.ExpressaoCrontab))
                this._inconformidades.Add(new RegraInvalida("Expressão Crontab não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.ExpressaoCrontab)));
            else if (this.ExpressaoCrontab.Length > 100)
                this._inconformidades.Add(new RegraInvalida("Expressão Crontab informada não pode conter mais de 100 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.ExpressaoCrontab)));
            else if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(this.ExpressaoCrontab))
                this._inconformidades.Add(new RegraInvalida("Expressão Crontab inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.ExpressaoCrontab)));

            if (string.IsNullOrWhiteSpace(this.SQLExecutar))
                this._inconformidades.Add(new RegraInvalida("SQL Executar não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.SQLExecutar)));

            // The e-mail list, up to 200 characters, is required only when e-mail notification is
            // on.
            if (this.EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(this.EmailFalha))
                    this._inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.EmailFalha)));
                else if (this.EmailFalha.Length > 200)
                    this._inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.EmailFalha)));
            }

            // A message recipient is required when message notification is on.
            if (this.EnviarMensagemFalha && ConversorHelper.Int(this.CodUsuariosMensagemFalha) == 0)
                this._inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasRotinasSQL>(x => x.CodUsuariosMensagemFalha)));

            // At least one choice is needed. With all three flags false, as in a new routine with
            // no option ticked, this message is added under the key "AvisoFalha", which names no
            // single property.
            if (!this.NaoEnviarAvisoFalha && !this.EnviarEmailFalha && !this.EnviarMensagemFalha)
                this._inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
        }
    }
}
