/*
 * Holds one integration code for a diagnosis under a given integration type and validates it
 * before saving. Validar(tipo, db) sets the inherited validation type and context, runs the
 * inherited Validar(), then writes an audit entry naming the type's description and the code.
 * Include and update both blank-normalize Descricao and check that a diagnosis, a type and a code
 * are given. They then reject a second row for the same diagnosis and type. Deletion carries no
 * checks.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    using System;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
    using Evvavex.Util;
    using System.Linq.Expressions;

    public class agrotoxico_TAB_DiagnosticosIntegracoes : EntidadeRN, Util.UI.IEntidade
    {

        #region " Campos "

        [System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedAttribute(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int CodDiagnosticos { get; set; }

        public Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao TipoIntegracao { get; set; }

        public string CodigoIntegracao { get; set; }

        public string Descricao { get; set; }

        public virtual agrotoxico_TAB_Diagnosticos agrotoxico_TAB_Diagnosticos { get; set; }

        #endregion

        #region " Métodos Públicos "

        /// <summary>
        /// Realiza a validação do objeto.
        /// </summary>
        /// <param name="tipoDeValidacao">Tipo de validação.</param>
        /// <param name="db">Objeto de contexto do DB.</param>
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // The inherited fields are set first because the duplicate query below reads _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            // The audit text uses RetornaDescricaoDoEnumerado to show the type's description
            // rather than its numeric value. The message starts with "Excluiu" only for a delete.
            Validar();

            /* Gravar Auditoria */
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Diagnóstico Integração Estados [{1} - {2}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), TipoIntegracao.RetornaDescricaoDoEnumerado(), CodigoIntegracao), "Diagnóstico Integração Estados", Cod.ToString(), "");
        }
        #endregion

        #region " Métodos Privados "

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

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // A whitespace-only Descricao is stored as null.
            if (string.IsNullOrWhiteSpace(Descricao))
                Descricao = null;
        }

        private void ValidarCampos()
        {
            // Either the foreign key or the navigation object satisfies this rule. A row attached
            // to a diagnosis object whose CodDiagnosticos is still 0 therefore passes.
            if (CodDiagnosticos == 0 && agrotoxico_TAB_Diagnosticos == null)
                _inconformidades.Add(new RegraInvalida("Diagnóstico não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_DiagnosticosIntegracoes>(x => x.CodDiagnosticos)));

            // NaoAplicavel counts as no integration type chosen.
            if (TipoIntegracao == Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao.NaoAplicavel)
                _inconformidades.Add(new RegraInvalida("Tipo de Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_DiagnosticosIntegracoes>(x => x.TipoIntegracao)));

            // "0" counts as missing, like null or "". IsNullOrEmpty still lets a whitespace-only
            // code such as " " through.
            if (string.IsNullOrEmpty(CodigoIntegracao) || CodigoIntegracao == "0")
                _inconformidades.Add(new RegraInvalida("Código Integração não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_DiagnosticosIntegracoes>(x => x.CodigoIntegracao)));

        }

        /// <summary>
        /// Uniqueness is per diagnosis and type, not per code. A second row for diagnosis 3 with an
        /// already used type fails even with a different CodigoIntegracao, and the message is tied
        /// to CodigoIntegracao.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var q =
                from integracoes in _db.agrotoxico_TAB_DiagnosticosIntegracoes
                where
                    integracoes.Cod != this.Cod
                    && integracoes.CodDiagnosticos == this.CodDiagnosticos
                    && integracoes.TipoIntegracao == this.TipoIntegracao
                select integracoes;

            if (q.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Tipo de Integração já associado ao diagnóstico."),
                    ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_DiagnosticosIntegracoes>(x => x.CodigoIntegracao)));
            }
        }

        #endregion
    }
}
