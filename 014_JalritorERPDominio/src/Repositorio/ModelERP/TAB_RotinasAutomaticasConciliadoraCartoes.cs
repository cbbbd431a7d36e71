/*
 * Validates and normalizes a scheduled routine that fetches card-reconciliation data from a chosen
 * provider on a cron schedule and reports failures by e-mail or internal message. Validar records
 * the operation kind and context, runs the inherited validation, then audits the routine.
 * Inclusion and update both run AjustarCampos before ValidarCampos. That order matters because the
 * adjustment clears fields that the chosen provider or the failure-notice choice does not use, and
 * the checks then see the cleared values. Cancel and delete add no rules.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using Evvavex.Crontab;
using Evvavex.Util;
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

// ReSharper disable once CheckNamespace
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasConciliadoraCartoes : EntidadeRN, IEntidade
    {
        #region [ P R O P R I E D A D E S ]

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string ExpressaoCrontab { get; set; }

        /// <summary>
        /// When this is true, AjustarCampos switches off both failure channels and clears their
        /// targets, which also satisfies the final at-least-one-option check.
        /// </summary>
        public bool NaoEnviarAvisoFalha { get; set; }

        public bool EnviarEmailFalha { get; set; }

        public bool EnviarMensagemFalha { get; set; }

        public string EmailFalha { get; set; }

        public int? CodUsuariosMensagemFalha { get; set; }

        public ConciliadoraCartao ConciliadoraCartao { get; set; }

        /// <summary>
        /// ChaveAcesso, ChaveSecreta and CodigoIndentificador are credentials whose requirements
        /// depend on ConciliadoraCartao, as the switch in ValidarCampos shows.
        /// </summary>
        public string ChaveAcesso { get; set; }

        public string ChaveSecreta { get; set; }

        public string CodigoIndentificador { get; set; }

        /// <summary>
        /// CodEmpresas and CodBandeirasCartao are single strings, limited to 500 and 200 characters
        /// for BoaVista, rather than related rows.
        /// </summary>
        public string CodEmpresas { get; set; }

        public string CodBandeirasCartao { get; set; }

        /// <summary>
        /// DataBase is required, and both null and DateTime.MinValue count as not filled in.
        /// </summary>
        public DateTime? DataBase { get; set; }

        public DateTime? DataUltimaExecucao { get; set; }

        public bool? BaixarTitulosAutomaticamente { get; set; }

        public OrigemRotinasAutomaticasConciliadoras? Origem { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        #endregion

        #region [ M E T O D O S ]
        #region [ V A L I D A Ç Õ E S ]

        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db) {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // Passes an extra empty string after the key. The action word is "Excluiu" only for a
            // delete audit action and "Gravou" otherwise.
            new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Rotina Conciliação de Cartões [{Cod.ToString()} - {Descricao}]", "RotinasConciliacoesCartoes", Cod.ToString(), string.Empty);
        }

        protected override void ValidarAoIncluir() {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar() {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() {
        }



        protected override void ValidarAoExcluir() {
        }

        #endregion


        #region [ R E G R A S   D E   N E G O C I O ]

        private void AjustarCampos() {
            // A user code of 0 becomes null, so the optional user reference holds no value instead
            // of 0.
            if (CodUsuariosMensagemFalha == 0) {
                CodUsuariosMensagemFalha = null;
            }

            // For example, NaoEnviarAvisoFalha = true with EnviarEmailFalha = true and EmailFalha
            // set ends with both flags false, EmailFalha empty and no user code, so ValidarCampos
            // raises no failure-notice errors.
            if (NaoEnviarAvisoFalha) {
                EnviarEmailFalha = false;
                EnviarMensagemFalha = false;

                EmailFalha = string.Empty;
                CodUsuariosMensagemFalha = null;
            }

            // BoaVista turns an empty company list into null, which the optional length check then
            // skips. Conciltec clears the secret key, companies and card brands, which it does not
            // use. Other providers are left unchanged.
            switch (ConciliadoraCartao) {
                case ConciliadoraCartao.BoaVista:
                    if (CodEmpresas == "") {
                        CodEmpresas = null;
                    }
                    break;

                case ConciliadoraCartao.Conciltec:
                    ChaveSecreta = null;
                    CodEmpresas = null;
                    CodBandeirasCartao = null;

                    break;
            }

        }

        private void ValidarCampos() {
            if (string.IsNullOrWhiteSpace(Descricao)) {
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.Descricao)));
            } else if (Descricao.Length > 100) {
                _inconformidades.Add(new RegraInvalida("Descrição informada não pode conter mais de 100 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.Descricao)));
            }

            // NA means no provider was chosen. It matches no case in the switch below, so this is
            // the only provider message added.
            if (ConciliadoraCartao == ConciliadoraCartao.NA) {
                _inconformidades.Add(new RegraInvalida("Conciliadora não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ConciliadoraCartao)));
            }

            // Only the listed providers get credential checks. BoaVista also requires card brands
            // and limits both keys to 50 characters. Conciltec requires just the access key, shown
            // to users as API KEY. Stone requires the access key, secret key and Stone Code, with
            // no length limits here.
            switch (ConciliadoraCartao) {
                case ConciliadoraCartao.BoaVista:

                    if (string.IsNullOrWhiteSpace(ChaveAcesso)) {
                        _inconformidades.Add(new RegraInvalida("Chave Acesso não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveAcesso)));
                    } else if (ChaveAcesso.Length > 50) {
                        _inconformidades.Add(new RegraInvalida("Chave Acesso informada não pode conter mais de 50 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveAcesso)));
                    }

                    if (string.IsNullOrWhiteSpace(ChaveSecreta)) {
                        _inconformidades.Add(new RegraInvalida("Chave Secreta não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveSecreta)));
                    } else if (ChaveSecreta.Length > 50) {
                        _inconformidades.Add(new RegraInvalida("Chave Secreta informada não pode conter mais de 50 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveSecreta)));
                    }

                    // Companies are optional for BoaVista: null is skipped, and only a length over
                    // 500 is an error.
                    if (CodEmpresas != null && CodEmpresas.Length > 500) {
                        _inconformidades.Add(new RegraInvalida("Empresas informada não pode conter mais de 500 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.CodEmpresas)));
                    }

                    if (string.IsNullOrWhiteSpace(CodBandeirasCartao)) {
                        _inconformidades.Add(new RegraInvalida("Bandeira não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.CodBandeirasCartao)));
                    } else if (CodBandeirasCartao.Length > 200) {
                        _inconformidades.Add(new RegraInvalida("Bandeiras informada não pode conter mais de 200 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.CodBandeirasCartao)));
                    }
                    break;

                case ConciliadoraCartao.Conciltec:

                    if (string.IsNullOrWhiteSpace(ChaveAcesso)) {
                        _inconformidades.Add(new RegraInvalida("API KEY não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveAcesso)));
                    } else if (ChaveAcesso.Length > 50) {
                        _inconformidades.Add(new RegraInvalida("API KEY informada não pode conter mais de 50 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveAcesso)));
                    }

                    break;

                case ConciliadoraCartao.Stone:
                    if (string.IsNullOrWhiteSpace(ChaveAcesso)) {
                        _inconformidades.Add(new RegraInvalida("Chave Acesso não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveAcesso)));
                    }

                    if (string.IsNullOrWhiteSpace(ChaveSecreta)) {
                        _inconformidades.Add(new RegraInvalida("Chave Secreta não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ChaveSecreta)));
                    }

                    if (string.IsNullOrWhiteSpace(CodigoIndentificador)) {
                        _inconformidades.Add(new RegraInvalida("Stone Code não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.CodigoIndentificador)));
                    }
                    break;
            }

            if (DataBase == null || DataBase == DateTime.MinValue) {
                _inconformidades.Add(new RegraInvalida("Data Base não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.DataBase)));
            }

            // The checks run in the order empty, too long, then syntax. So ValidaExpressaoCron
            // only sees a non-blank expression of at most 100 characters, and each bad expression
            // yields one message.
            if (string.IsNullOrWhiteSpace(ExpressaoCrontab)) {
                _inconformidades.Add(new RegraInvalida("Expressão Crontab não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ExpressaoCrontab)));
            } else if (ExpressaoCrontab.Length > 100) {
                _inconformidades.Add(new RegraInvalida("Expressão Crontab informada não pode conter mais de 100 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ExpressaoCrontab)));
            } else if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(ExpressaoCrontab)) {
                _inconformidades.Add(new RegraInvalida("Expressão Crontab inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.ExpressaoCrontab)));
            }

            // Only presence and a total length of 200 characters are checked, not address format,
            // although the message allows for several addresses.
            if (EnviarEmailFalha) {
                if (string.IsNullOrWhiteSpace(EmailFalha)) {
                    _inconformidades.Add(new RegraInvalida("E-mail(s) de falha não informado(s).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.EmailFalha)));
                } else if (EmailFalha.Length > 200) {
                    _inconformidades.Add(new RegraInvalida("E-mail de falha informado não pode conter mais de 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.EmailFalha)));
                }
            }

            // When internal messages are enabled, Int() of the user code must be non-zero.
            // AjustarCampos has already turned 0 into null.
            if (EnviarMensagemFalha && CodUsuariosMensagemFalha.Int() == 0) {
                _inconformidades.Add(new RegraInvalida("Usuário para mensagem de falha não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasConciliadoraCartoes>(x => x.CodUsuariosMensagemFalha)));
            }

            // At least one of the three notice options must be on. The error uses the key
            // "AvisoFalha", which names no property, to refer to the group of options.
            if (!NaoEnviarAvisoFalha && !EnviarEmailFalha && !EnviarMensagemFalha) {
                _inconformidades.Add(new RegraInvalida("Forma de aviso de falha não selecionado. É necessário selecionar pelo menos um deles.", "AvisoFalha"));
            }
        }

        #endregion
        #endregion
    }
}
