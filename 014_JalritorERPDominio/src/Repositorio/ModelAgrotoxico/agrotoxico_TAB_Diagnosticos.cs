/*
 * Holds a diagnosis record and validates it before saving: its description, an optional common
 * name, and links to integration codes and recipe diagnoses. Validar(tipo, db) stores the
 * validation type and database context in inherited fields, runs the inherited Validar(), then
 * writes an audit entry. Include and update share one sequence: blank-normalize the common name,
 * require a description, then query the database for another diagnosis with the same description.
 * The delete hook refuses removal while recipe diagnoses still reference the record. Problems are
 * collected in _inconformidades; these methods do not throw them.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    using System;
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using System.Linq.Expressions;
    using Evvavex.Util;

    public class agrotoxico_TAB_Diagnosticos : EntidadeRN, Util.UI.IEntidade
    {

        /// <summary>
        /// Both collections start as empty sets, so a new diagnosis can be counted or added to
        /// before anything is loaded from the database.
        /// </summary>
        public agrotoxico_TAB_Diagnosticos()
        {
            this.agrotoxico_TAB_DiagnosticosIntegracoes = new HashSet<agrotoxico_TAB_DiagnosticosIntegracoes>();
            this.agrotoxico_TAB_ReceitaDiagnosticos = new HashSet<agrotoxico_TAB_ReceitaDiagnosticos>();
        }

        #region " Campos "

        [System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedAttribute(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public string Descricao { get; set; }

        public string NomeComum { get; set; }

        public int? CodDiagnosticoIntegracaoReceituarioPortal { get; set; }

        public virtual ICollection<agrotoxico_TAB_DiagnosticosIntegracoes> agrotoxico_TAB_DiagnosticosIntegracoes { get; set; }

        public virtual ICollection<agrotoxico_TAB_ReceitaDiagnosticos> agrotoxico_TAB_ReceitaDiagnosticos { get; set; }

        #endregion

        #region " Métodos Públicos "

        /// <summary>
        /// Realiza a validação do objeto.
        /// </summary>
        /// <param name="tipoDeValidacao">Tipo de validação.</param>
        /// <param name="db">Objeto de contexto do DB.</param>
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // The inherited fields are set first because the duplicate check below queries through
            // _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            // After Validar() returns, an audit entry is written. Its text starts with "Excluiu"
            // only for a delete and with "Gravou" for any other action, e.g. "Gravou Diagnóstico
            // [12 - Ferrugem]".
            Validar();

            /* Gravar Auditoria */
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Diagnóstico [{1} - {2}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), Cod.ToString(), Descricao), "Diagnóstico", Cod.ToString(), "");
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
            // Count() runs over the navigation collection, so a single linked recipe diagnosis is
            // enough to add an inconformity and block the delete.
            if (agrotoxico_TAB_ReceitaDiagnosticos.Count() > 0)
                _inconformidades.Add(new RegraInvalida($"Não é possível excluir o diagnóstico [{Descricao}], existem receitas relacionadas.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Diagnosticos>(x => x.Descricao)));
        }

        private void AjustarCampos()
        {
            // A blank or whitespace-only common name is stored as null, so "   " and null end up
            // the same.
            if (string.IsNullOrWhiteSpace(NomeComum))
                NomeComum = null;
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Diagnóstico não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Diagnosticos>(x => x.Descricao)));
        }

        /// <summary>
        /// The Cod != this.Cod filter lets an update keep its own description. Record 5 saving
        /// "Ferrugem" ignores row 5, while a new record with the same text finds row 5 and fails.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var q =
                from diagnostico in _db.agrotoxico_TAB_Diagnosticos
                where
                    diagnostico.Cod != this.Cod
                    && diagnostico.Descricao == this.Descricao
                select diagnostico;

            if (q.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Diagnóstico já cadastrado."),
                    ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Diagnosticos>(x => x.Descricao)));
            }
        }

        #endregion

    }
}
