/*
 * Defines a scheduled routine that emails the output of a report generator to a recipient list,
 * plus how failures are reported. The two-argument Validar stores the validation type and database
 * context in inherited fields and then calls the inherited Validar(), whose include, update,
 * cancel and delete overrides are below. Include and update first normalize fields and then check
 * them. Each failed rule is added to the inherited _inconformidades list as a RegraInvalida that
 * names the property. Cancel and delete check nothing. The constructor sets up an empty collection
 * of filter parameters for the routine.
 */
using Evvavex.Crontab;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;

    public class TAB_RotinasAutomaticasEnvioRelatorios : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Both fields must be set before Validar() runs, because the overrides read the validation
        /// type and context from them.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // Adjusting first means a failure user given as 0 is already null when ValidarCampos
            // runs. The check there fails on null and on 0 alike.
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        /// <summary>
        /// Cancelling and deleting add no rules, so either one passes with no inconformities.
        /// </summary>
        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // A zero user code is saved as null rather than 0.
            if (CodUsuariosMensagemFalha == 0)
                CodUsuariosMensagemFalha = null;
        }

        private void ValidarCampos()
        {
            // IsNullOrWhiteSpace rejects null, empty and blank text. A description of "   " fails
            // just like a missing one.
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioRelatorios>(x => x.Descricao)));

            if (string.IsNullOrWhiteSpace(Destinatarios))
                _inconformidades.Add(new RegraInvalida("Destinatário(s) não informado(s)", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioRelatorios>(x => x.Destinatarios)));

            if (string.IsNullOrWhiteSpace(TituloEmail))
                _inconformidades.Add(new RegraInvalida("Titulo não informado", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioRelatorios>(x => x.TituloEmail)));

            // A failure email address is needed only when EnviarEmailFalha is true. With the flag
            // off, an empty EmailFalha passes.
            if (EnviarEmailFalha && string.IsNullOrWhiteSpace(EmailFalha))
                _inconformidades.Add(new RegraInvalida("É necessário adicionar um email", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioRelatorios>(x => x.EmailFalha)));

            // GetValueOrDefault turns null into 0, so a null code and a zero code both fail while
            // EnviarMensagemFalha is true.
            if (EnviarMensagemFalha && CodUsuariosMensagemFalha.GetValueOrDefault() == 0)
                _inconformidades.Add(new RegraInvalida("É necessário adicionar um usuário", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioRelatorios>(x => x.CodUsuariosMensagemFalha)));

            // The cron expression is always passed to the library check, even when it is null or
            // blank. Whether such a value fails is up to that library.
            if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasEnvioRelatorios>(x => x.ExpressaoCrontab)));
        }

        //Início campos da tabela TAB_RotinasAutomaticasEnvioRelatorios

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string Destinatarios { get; set; }
        public string TituloEmail { get; set; }
        public string TextoEmail { get; set; }
        /// <summary>
        /// Points to the report generator, reached through TAB_GeradorRelatoriosArquivos.
        /// Validation does not check this value.
        /// </summary>
        public int CodGeradorArquivos { get; set; }
        /// <summary>
        /// No rule reads this flag. Failure emails and messages are checked only through their own
        /// flags.
        /// </summary>
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public string EmailFalha { get; set; }

        //Fim campos da tabela TAB_RotinasAutomaticasEnvioRelatorios

        //Início propriedades estrangeiras da tabela TAB_RotinasAutomaticasEnvioRelatorios

        public TAB_RotinasAutomaticasEnvioRelatorios()
            {
                // A new routine starts with an empty, non-null set of filter parameters, so
                // callers can add to it without a null check.
                this.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros = new HashSet<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros>();
            }
        public virtual TAB_GeradorRelatoriosArquivos TAB_GeradorRelatoriosArquivos { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros> TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros { get; set; }

        //Fim propriedades estrangeiras da tabela TAB_RotinasAutomaticasEnvioRelatorios
    }

}
