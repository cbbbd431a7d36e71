/*
 * Validates the automatic-routine configuration, which is a communication URL plus a token
 * reference, and writes an audit entry keyed by its Cod. Validar stores the validation type and
 * context, runs the inherited validation, then records the audit. On insert and update the URL is
 * first adjusted to end with a slash and only then checked, so every check sees the adjusted
 * value. Cancel and delete do nothing.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Linq;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Evvavex.Util;

    public class TAB_RotinasAutomaticas : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public string UrlComunicacao { get; set; }
        public int CodTokenAPI { get; set; }
        public virtual TAB_TokenAPI TAB_TokenAPI { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Auditoria(_db).Gravar(auditoriaAcao,
                $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Configuração de Rotinas Automáticas [{this.Cod.ToString()}]",
                "ConfiguracaoRotinasAutomaticas", this.Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustaCampos()
        {
            // Null or empty URLs are left alone so that ValidarCampos reports them as missing.
            if (!string.IsNullOrEmpty(this.UrlComunicacao))
            {
                // Example: "host/api" becomes "host/api/". A URL that already ends in '/' is
                // unchanged.
                if (!this.UrlComunicacao.Last<char>().Equals('/'))
                    this.UrlComunicacao += "/";
            }
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrEmpty(this.UrlComunicacao))
                _inconformidades.Add(new RegraInvalida("Url de comunicação obrigatória não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticas>(x => x.UrlComunicacao)));

            // This runs on the adjusted value, so a 200-character URL without a trailing slash
            // grows to 201 and fails. For a null URL the lifted comparison is false, so only the
            // required-field error appears.
            if (this.UrlComunicacao?.Length > 200)
                _inconformidades.Add(new RegraInvalida("Url de comunicação informada não pode conter mais de 200 carecteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticas>(x => x.UrlComunicacao)));

            // A zero token key is treated as not informed.
            if (this.CodTokenAPI == 0)
                _inconformidades.Add(new RegraInvalida("Código de token API obrigatório não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticas>(x => x.CodTokenAPI)));
        }
    }
}
