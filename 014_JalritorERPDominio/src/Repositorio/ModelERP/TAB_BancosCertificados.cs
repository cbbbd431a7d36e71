/*
 * Holds a bank's digital-certificate record, with key and certificate material as byte arrays and
 * an Ativo flag. Validar stores the validation type and context, runs the base validation, and
 * always writes an audit entry afterwards. Insert checks field rules and then the
 * one-active-certificate rule. Update checks only the active rule. The field rules apply only when
 * the unmapped NumeroBanco is 748, and then require company, city, state and a semicolon-separated
 * e-mail list. The active rule queries the database for other active certificates of the same
 * CodBancos.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_BancosCertificados : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // _db must be set before Validar() runs, because ValidarCertificadoAtivos queries
            // through it.
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            Validar();

            #region Auditoria

            Auditoria auditoria = new Auditoria(_db);

            string descricao = "";

            if (auditoriaAcao == Auditoria.Acao.Excluiu) descricao = "Excluiu";
            else descricao = "Gravou";
            // Example: deleting Cod 7 of bank 3 gives "Excluiu Certificado 7 no banco 3"; any
            // other action starts with "Gravou".
            descricao += " Certificado " + this.Cod.ToString() + " no banco " + this.CodBancos;

            auditoria.Gravar(auditoriaAcao, descricao, "Certificado", this.Cod.ToString());

            #endregion Auditoria
        }

        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        /// <summary>
        /// Field rules run only on insert, so an update with a blank e-mail or company is not
        /// rejected by this class.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();

            ValidarCampos();

            ValidarCertificadoAtivos();
        }

        /// <summary>
        /// Only the active-certificate rule runs here, so switching Ativo on is still checked
        /// against the bank's other certificates.
        /// </summary>
        protected override void ValidarAoAtualizar()
        {
            ValidarCertificadoAtivos();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }
        #endregion Toda validação que o objeto deve fazer ao incluir ou atualizar

        #region Ajusta Campos

        private void AjustarCampos()
        {
        }

        #endregion Ajusta Campos

        #region Validar Campos
        private void ValidarCampos()
        {
            // NumeroBanco is not persisted, so the caller must set it before validating. Left at
            // 0, the whole block is skipped and no field is required.
            if (this.NumeroBanco == 748)
            {
                // Null and 0 are both treated as no company; the same holds for the city below.
                if (CodEmpresas == null || CodEmpresas == 0)
                    _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.CodEmpresas)));

                if (CodCidades == null || CodCidades == 0)
                    _inconformidades.Add(new RegraInvalida("Cidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.CodCidades)));

                if (string.IsNullOrWhiteSpace(Estado))
                    _inconformidades.Add(new RegraInvalida("Estado não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.Estado)));

                // The 500-character limit and the per-address format check both run, so one long
                // invalid value can add two rules.
                if (!string.IsNullOrEmpty(Email))
                {
                    if (Email.Length > 500)
                        _inconformidades.Add(new RegraInvalida("Email não pode conter mais de 500 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.Email)));

                    var emails = Email.Split(';');
                    foreach (var EmailCliente in emails)
                    {
                        if (!ValidacoesHelper.ValidaEmail(EmailCliente))
                            _inconformidades.Add(new RegraInvalida("Email informado esta no formato inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.Email)));
                    }
                }
                else
                {
                    // When the block applies, an e-mail is mandatory.
                    _inconformidades.Add(new RegraInvalida("Email não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.Email)));
                }
            }

        }
        #endregion Validar Campos

        #region Validar Certificados Ativos
        private void ValidarCertificadoAtivos()
        {
            // Counts the certificates of the same bank that are active, excluding this row by Cod,
            // so re-saving an already active certificate does not conflict with itself.
            var possuiAtivo = _db.TAB_BancosCertificados.Where(b => b.Cod != this.Cod &&
                                                                    b.CodBancos == this.CodBancos &&
                                                                    b.Ativo     == true).Count();

            // A conflict is reported only when this record is active too. Saving an inactive
            // certificate never fails here.
            if (possuiAtivo > 0 && this.Ativo)
            {
                // The bank description is fetched only to build the message. If no bank matches,
                // FirstOrDefault returns null and the description part is left empty.
                var descricaoBanco = _db.TAB_Bancos.Where(b => b.Cod == this.CodBancos).Select(b => b.Descricao).FirstOrDefault();

                _inconformidades.Add(new RegraInvalida($"Já existe um certificado ativo para o banco {this.CodBancos} - {descricaoBanco}.",
                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_BancosCertificados>(x => x.Ativo)));
            }
        }
        #endregion Validar Certificados Ativos

        public int Cod { get; set; }
        public int CodBancos { get; set; }
        public int? CodEmpresas { get; set; }
        public int? CodCidades { get; set; }
        public string Estado { get; set; }
        public string Email { get; set; }
        public DateTime? DataCriacao { get; set; }
        public DateTime? DataVencimento { get; set; }
        public string Status { get; set; }
        public bool Ativo { get; set; }
        public byte[] PrivateKey { get; set; }
        public byte[] PublicKey { get; set; }
        public byte[] RequisicaoCertificado { get; set; }
        public byte[] CertificadoDigital { get; set; }
        public byte[] ClientIDItau { get; set; }
        public byte[] TokenTemporarioItau { get; set; }
        public byte[] ChaveSessaoItau { get; set; }

        /// <summary>
        /// Marked NotMapped, so it is never loaded from or saved to the table and is 0 unless set
        /// in code.
        /// </summary>
        [NotMapped]
        public int NumeroBanco { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Bancos TAB_Bancos { get; set; }
        public virtual TAB_Cidades TAB_Cidades { get; set; }
    }
}
