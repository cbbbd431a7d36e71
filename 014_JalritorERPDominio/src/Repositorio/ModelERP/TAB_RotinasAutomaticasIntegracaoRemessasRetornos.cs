/*
 * Configures an automatic routine that processes bank remittance or return files on a crontab
 * schedule, along with the banks and companies it covers and how failures are reported. Validar
 * stores the validation type and context, runs the inherited Validar(), and then writes an audit
 * entry keyed by Cod. On insert and update, AjustarCampos normalises the row, ValidarCampos checks
 * it, and ValidarRegistrosDuplicados rejects a repeated crontab expression. On delete, the
 * routine's bank and company rows are marked for removal.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    #region using
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Evvavex.Crontab;
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    #endregion

    public class TAB_RotinasAutomaticasIntegracaoRemessasRetornos : EntidadeRN, IEntidade
    {
        #region interface
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} configuração de integração de remessas/retornos [{Cod.ToString()}]", "ConfiguracaoIntegracaoRemessasRetornos", Cod.ToString(), string.Empty, false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistrosDuplicados();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistrosDuplicados();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir()
        {
            // Marks the routine's Empresas and Bancos child rows as deleted in _db alongside the
            // routine itself.
            RemoveRegistrosEstrangeiros();
        }
        #endregion

        #region ajustes

        private void AjustarCampos()
        {
            // Company rows are dropped for Retorno routines and when the set is empty. A set that
            // is already null is left alone, because null?.Count gives null, which is not equal to
            // 0.
            if (TipoIntegracao == RotinasAutomaticasTipoIntegracao.Retorno || TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas?.Count == 0)
                this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas = null;

            // An empty bank set becomes null, which ValidarCampos then reports as "Nenhum banco
            // informado". This is why adjusting must run before validating.
            if (this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Count == 0)
                this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos = null;

            if (CodUsuariosMensagemFalha == 0)
                CodUsuariosMensagemFalha = null;

            // Opting out of failure notices clears both channels and their targets, so the email
            // and message checks in ValidarCampos have nothing to enforce and the
            // at-least-one-channel rule is satisfied.
            if (NaoEnviarAvisoFalha)
            {
                EnviarEmailFalha = false;
                EnviarMensagemFalha = false;
                EmailFalha = string.Empty;
                CodUsuariosMensagemFalha = null;
            }

            // A Retorno routine keeps no base date, so an unset DateTime.MinValue is stored as
            // null. For Remessa, the same value is reported as an error in ValidarCampos.
            if (TipoIntegracao == RotinasAutomaticasTipoIntegracao.Retorno && DataBase == DateTime.MinValue)
                DataBase = null;            
        }

        private void ValidarCampos()
        {
            // Checked independently of the other rules, so a disabled general setting is reported
            // together with any field errors; the error is attached to Descricao.
            if (_db.ConfGeral.HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato == false)
                _inconformidades.Add(new RegraInvalida("Para utilização desta rotina é necessário habilitar a opção 'Habilitar Geração de Arquivos de Remessa/Retorno Bancário em Novo Formato' em Conf. Geral > Financeiro.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.Descricao)));

            // The length limit is checked only when a description is present, so a blank one
            // yields a single error. For example, 101 characters fails and 100 passes.
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.Descricao)));
            else if (Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.Descricao)));

            if (this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos == null)
                _inconformidades.Add(new RegraInvalida("Nenhum banco informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos>(x => x.CodBancos)));

            // The three checks stop at the first failure: blank, then over 100 characters, then
            // syntax via ValidaExpressaoCron. The syntax check therefore only sees non-blank text
            // of at most 100 characters.
            if (string.IsNullOrWhiteSpace(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão crontab não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.ExpressaoCrontab)));
            else if (ExpressaoCrontab.Length > 100)
                _inconformidades.Add(new RegraInvalida("Expressão crontab não deve conter mais que 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.ExpressaoCrontab)));
            else if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão crontab inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.ExpressaoCrontab)));

            if (TipoIntegracao == RotinasAutomaticasTipoIntegracao.Remessa && DataBase == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data base não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.DataBase)));

            // The email checks apply only when the email channel is on, and the whole EmailFalha
            // text is limited to 200 characters.
            if (EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(EmailFalha))
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.EmailFalha)));
                else if (EmailFalha.Length > 200)
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.EmailFalha)));
            }

            // The user code is converted with ConversorHelper.Int, and a result of 0 counts as no
            // user chosen.
            if (EnviarMensagemFalha && ConversorHelper.Int(CodUsuariosMensagemFalha) == 0)
                _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.CodUsuariosMensagemFalha)));

            // Requires at least one of opting out, email or message. The error is tied to the name
            // "AvisoFalha", which is not a property of this class.
            if (NaoEnviarAvisoFalha == false && EnviarEmailFalha == false && EnviarMensagemFalha == false)
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
        }

        private void ValidarRegistrosDuplicados()
        {
            // Only existence matters, so each match is projected to the constant 1 and counted. A
            // row conflicts when another Cod uses exactly the same ExpressaoCrontab text. For
            // example, saving a new routine with "0 2 * * *" while routine 5 already has it is
            // flagged, but updating routine 5 itself is not.
            IQueryable<int> registros = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos
                .Where(rot => rot.Cod != Cod && rot.ExpressaoCrontab == ExpressaoCrontab)
                .Select(rot => 1);

            if (registros.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Já existem rotinas automáticas de integração de remessas/retornos cadastradas com essa expressão crontab. É indicado configurar rotinas desse mesmo tipo com horários diferentes, evitando que sejam executadas no mesmo momento.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasIntegracaoRemessasRetornos>(x => x.ExpressaoCrontab)));
        }

        private void RemoveRegistrosEstrangeiros()
        {
            _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.RemoveRange(this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas);
            _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.RemoveRange(this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos);
        }
        #endregion

        /// <summary>
        /// Both sets start empty, so AjustarCampos can read their Count on a new instance.
        /// </summary>
        public TAB_RotinasAutomaticasIntegracaoRemessasRetornos()
        {
            this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos = new HashSet<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos>();
            this.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas = new HashSet<TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public RotinasAutomaticasTipoIntegracao TipoIntegracao { get; set; }
        public RotinasAutomaticasFinalidadeIntegracao FinalidadeIntegracao { get; set; }
        public bool FazerBaixaLiquidacaoTitulos { get; set; }
        public string ExpressaoCrontab { get; set; }
        public DateTime? DataBase { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public Nullable<int> CodUsuariosMensagemFalha { get; set; }
        public string EmailFalha { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos> TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas> TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas { get; set; }
    }
}
