#pragma warning disable CS0809

using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Configuration of a scheduled routine that cancels documents of one type after they have
    /// stayed in a status for TempoPermanenciaStatus. Child rows link it to companies and, for
    /// pre-sale documents, to statuses.
    /// </summary>
    public class TAB_RotinasAutomaticasCancelamentoDocumentos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // The audit entry is written after Validar() returns. Its text says "Excluiu" only for
            // deletions and "Gravou" for both insert and update.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Acao.Excluiu ? "Excluiu" : "Gravou")} Configuração de Cancelamento de Documentos [{Cod}]", "ConfiguracaoCancelamentoDocumentos", Cod.ToString(), string.Empty, false);
        }

        /// <summary>
        /// Fields are adjusted before they are checked, so validation sees the normalised values,
        /// such as a zero user code already turned into null.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir()
        {
            RemoveRegistrosEstrangeiros();
        }

        private void AjustarCampos()
        {
            // An empty company set is stored as null instead of as an empty collection.
            if (TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Count == 0)
                TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas = null;

            // Zero means no user was chosen, so it is kept as null to leave the optional user
            // reference empty.
            if (CodUsuariosMensagemFalha == 0)
                CodUsuariosMensagemFalha = null;

            // Opting out of failure notices clears every notice field, so no e-mail address or
            // user is kept from an earlier choice.
            if (NaoEnviarAvisoFalha)
            {
                EnviarEmailFalha = false;
                EnviarMensagemFalha = false;
                EmailFalha = string.Empty;
                CodUsuariosMensagemFalha = null;
            }

            // The status list and the cancellation reason apply only to pre-sale documents. This
            // runs before ValidarCampos, so the pre-sale checks never read the status collection
            // after it is nulled here.
            if (TipoDocumento != TipoDocumento.PreVenda)
            {
                TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus = null;
                CodMotivoCancelamento = null;
            }
        }

        private void ValidarCampos()
        {
            if (TipoDocumento == TipoDocumento.Nenhum)
                _inconformidades.Add(new RegraInvalida("Documento não informado", nameof(TipoDocumento)));

            // horários de execução devem ser separados por |
            if (string.IsNullOrEmpty(HorarioExecucao))
                _inconformidades.Add(new RegraInvalida("Horário de execução não informado", nameof(HorarioExecucao)));
            else
            {
                // The 100-character limit includes the '|' separators.
                if (HorarioExecucao.Length > 100)
                    _inconformidades.Add(new RegraInvalida("Horário de execução informado não pode conter mais de 100 carecteres", nameof(HorarioExecucao)));

                // Each piece between '|' must be accepted by FormatHelper.Hora as hour and minute.
                // Every piece that gives an empty result adds its own inconformity.
                var listaHora = HorarioExecucao.Split('|').ToList();
                string hora;
                foreach (var h in listaHora)
                {
                    hora = FormatHelper.Hora(h, FormatHelper.FormatHoraMinuto.HHMM);
                    if (string.IsNullOrEmpty(hora))
                        _inconformidades.Add(new RegraInvalida("Horário de execução informado está em um formato inválido", nameof(HorarioExecucao)));
                }
            }

            if (TipoDocumento == TipoDocumento.PreVenda)
            {
                if (TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Count == 0)
                    _inconformidades.Add(new RegraInvalida("Status da Pré-Venda não informado", "CodPreVendaConfiguradorStatus"));
                // Both null and zero count as a missing reason.
                if (CodMotivoCancelamento == null || CodMotivoCancelamento == 0)
                    _inconformidades.Add(new RegraInvalida("Motivo não informado", nameof(CodMotivoCancelamento)));
            }

            if (TempoPermanenciaStatus == 0)
                _inconformidades.Add(new RegraInvalida("Tempo de permanência no status não informado", nameof(TempoPermanenciaStatus)));

            if (EnviarEmailFalha)
            {
                if (string.IsNullOrWhiteSpace(EmailFalha))
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", nameof(EmailFalha)));

                if (EmailFalha?.Length > 200)
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", nameof(EmailFalha)));
            }

            // Int() is used because the user code may still be null here.
            if (EnviarMensagemFalha && CodUsuariosMensagemFalha.Int() == 0)
                _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", nameof(CodUsuariosMensagemFalha)));

            // At least one choice must be set: opting out, e-mail, or message.
            if (!NaoEnviarAvisoFalha && !EnviarEmailFalha && !EnviarMensagemFalha)
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
        }

        private void ValidarRegistroDuplicado()
        {
        }

        /// <summary>
        /// Child rows are removed through the context so that deleting the configuration leaves no
        /// company or status links pointing at it.
        /// </summary>
        private void RemoveRegistrosEstrangeiros()
        {
            _db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.RemoveRange(TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas);
            _db.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.RemoveRange(TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus);
        }

        public TAB_RotinasAutomaticasCancelamentoDocumentos()
        {
            TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas = new HashSet<TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas>();
            TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus = new HashSet<TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus>();
        }        

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public TipoDocumento TipoDocumento { get; set; }        
        public string HorarioExecucao { get; set; }
        public int TempoPermanenciaStatus { get; set; }
        public int? CodMotivoCancelamento { get; set; }        
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_Motivos TAB_Motivos { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas> TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus> TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus { get; set; }        
    }
}
