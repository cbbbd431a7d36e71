/*
 * Holds a document sent for electronic signature: its origin, company, user, folder, signing state
 * and file bytes. Validar stores the validation type and context, runs the inherited Validar(),
 * and then records an audit entry. Every adjusting and checking method below is empty, so
 * validation adds no rule of its own for insert or update.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_AssinaturasEletronicasDocumentos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
            // This entity has no Cod property, so the audit entry is keyed by CodDocumentoOrigem
            // instead.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Assinatura Eletrônica Documentos.", "AssinaturasEletronicasDocumentos", CodDocumentoOrigem.ToString(), string.Empty, false);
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
        public TAB_AssinaturasEletronicasDocumentos()
        {
        }

        public int CodDocumentoOrigem { get; set; }
        public TipoDocumentoOrigem TipoDocumentoOrigem { get; set; }
        public int CodEmpresas { get; set; }
        public int CodUsuarios { get; set; }
        /// <summary>
        /// IdDocumento and Assinado are nullable, so a row may exist without them, while IdPasta,
        /// CodEmpresas and CodUsuarios are plain ints and cannot be null.
        /// </summary>
        public Nullable<int> IdDocumento { get; set; }
        public string ChaveDocumento { get; set; }
        public int IdPasta { get; set; }
        public string Descricao { get; set; }
        public Nullable<bool> Assinado { get; set; }
        public string UrlDownload { get; set; }
        /// <summary>
        /// Arquivo carries the file's raw bytes next to UrlDownload; neither is checked here.
        /// </summary>
        public byte[] Arquivo { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
