/*
 * Holds one signature request for a document: its request id and key, recipients, status and
 * dates. Validar stores the validation type and context, runs the inherited Validar(), and then
 * records an audit entry keyed by Cod. All adjusting and checking methods are empty, so no field
 * is checked on insert or update.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_AssinaturasEletronicasDocumentosSolicitacoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Solicitação de Assinatura Eletrônica.", "AssinaturasEletronicasDocumentosSolicitacoes", Cod.ToString(), string.Empty, false);
        }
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

        protected override void ValidarAoExcluir() { }

        #region ajustes
        private void AjustarCampos()
        {
        }
        private void ValidarCampos()
        {
        }
        private void ValidarRegistroDuplicado()
        {
        }
        #endregion

        public TAB_AssinaturasEletronicasDocumentosSolicitacoes()
        {
        }

        public int Cod { get; set; }
        public int IdSolicitacaoAssinatura { get; set; }
        public string ChaveSolicitacaoAssinatura { get; set; }
        /// <summary>
        /// ChaveDocumento is a plain string. The numeric link to
        /// TAB_AssinaturasEletronicasDocumentos is the nullable CodAssinaturasEletronicasDocumentos
        /// further down, and this class keeps no navigation property for it.
        /// </summary>
        public string ChaveDocumento { get; set; }
        public string Destinatarios { get; set; }
        /// <summary>
        /// Status is typed with the StatusAssinatura enum from the PlugSign integration namespace,
        /// written fully qualified, while TipoDocumentoOrigem below uses the ERP's own
        /// AssinaturaEletronica enum.
        /// </summary>
        public Jalritor.Integracoes.PlugSign.StatusAssinatura Status { get; set; }
        /// <summary>
        /// All three dates are nullable and none is set or checked in this class, so readers must
        /// handle null.
        /// </summary>
        public Nullable<DateTime> DataVencimento { get; set; }
        public Nullable<DateTime> DataEnvio { get; set; }
        public Nullable<DateTime> DataUltimaAlteracao { get; set; }

        // Columns the map configures as well (NumSolicitacao to CodAssinaturasEletronicasDePara).
        public string NumSolicitacao { get; set; }
        public string Situacao { get; set; }
        public string XML { get; set; }
        public Nullable<int> CodAssinaturasEletronicasDocumentos { get; set; }
        public Nullable<RegrasDeNegocio.AssinaturaEletronica.Enumerados.TipoDocumentoOrigem> TipoDocumentoOrigem { get; set; }
        public Nullable<int> CodAssinaturasEletronicasDePara { get; set; }
    }
}
