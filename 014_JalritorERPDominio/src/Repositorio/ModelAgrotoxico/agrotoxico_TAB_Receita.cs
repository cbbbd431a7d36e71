/*
 * Holds a recipe that ties a product, a culture and an application type to dose, timing, toxicity
 * and formulation text, plus its recipe diagnoses, and validates it before saving. Validar(tipo,
 * db) sets the inherited validation type and context, runs the inherited Validar(), then writes
 * one or two audit entries. Include and update check the required text fields and length limits.
 * They then query for another recipe with the same product, culture and application type. The
 * cancel, delete and field-adjustment hooks are empty, so nothing here blocks a deletion.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using Evvavex.Util;
    using System.Linq.Expressions;

    public class agrotoxico_TAB_Receita : EntidadeRN, Util.UI.IEntidade
    {
        /// <summary>
        /// The diagnoses start as an empty set, so a new recipe can receive them before it is
        /// saved.
        /// </summary>
        public agrotoxico_TAB_Receita()
        {
            this.agrotoxico_TAB_ReceitaDiagnosticos = new HashSet<agrotoxico_TAB_ReceitaDiagnosticos>();
        }

        #region " Campos "

        public int Cod { get; set; }

        public bool Ativo { get; set; }

        public int CodCulturas { get; set; }

        public int CodProdutos { get; set; }

        public int CodTiposAplicacaoAgrotoxicos { get; set; }

        public decimal DosePotencial { get; set; }

        public string Epoca { get; set; }

        public string ModalidadeAplicacao { get; set; }

        public string IntervaloSeguranca { get; set; }

        public string Fitoxidade { get; set; }

        public string Toxidade { get; set; }

        public string Formulacao { get; set; }

        public string Concentracao { get; set; }

        public string Orientacao { get; set; }

        public decimal ConversorDose { get; set; }

        public string Observacoes { get; set; }

        public int? CodReceitaIntegracaoReceituarioPortal { get; set; }

        public virtual TAB_Culturas TAB_Culturas { get; set; }

        public virtual TAB_Produtos TAB_Produtos { get; set; }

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
            // The inherited fields are set first because the duplicate query below reads _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            // After Validar() returns, one entry with the recipe Cod and product code is always
            // written. An include adds a second entry about the recipe's diagnoses.
            Validar();

            /* Gravar Auditoria */
            new Auditoria(_db).Gravar(auditoriaAcao,
                string.Format("{0} receita. [{1}, {2}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), Cod.ToString(), CodProdutos),
                " Receita",
                Cod.ToString(),
                string.Empty);

            // Inside this branch the action is Incluiu, so the ternary always picks "Gravou", e.g.
            // "Gravou diagnóstido da receita. [8, 14]".
            if (auditoriaAcao == Auditoria.Acao.Incluiu)
            {
                new Auditoria(_db).Gravar(auditoriaAcao,
                    string.Format("{0} diagnóstido da receita. [{1}, {2}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), Cod.ToString(), CodProdutos),
                    " Receita",
                    Cod.ToString(),
                    string.Empty);
            }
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

        }

        private void ValidarCampos()
        {
            // For required text fields, null, "" and whitespace-only all fail. Each missing field
            // adds its own inconformity, so several can be reported together.
            if (string.IsNullOrWhiteSpace(IntervaloSeguranca))
                _inconformidades.Add(new RegraInvalida("Intervalo de segurança não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.IntervaloSeguranca)));

            if (string.IsNullOrWhiteSpace(Epoca))
                _inconformidades.Add(new RegraInvalida("Época não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Epoca)));

            // With ?., a null Epoca skips the length test because null > 2000 is false, and the
            // blank check above reports it instead. A 2001-character Epoca fails here.
            if (Epoca?.Length > 2000)
                _inconformidades.Add(new RegraInvalida("Época não pode ultrapassar 2000 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Epoca)));

            if (string.IsNullOrWhiteSpace(Toxidade))
                _inconformidades.Add(new RegraInvalida("Toxidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Toxidade)));

            if (string.IsNullOrWhiteSpace(Formulacao))
                _inconformidades.Add(new RegraInvalida("Formulação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Formulacao)));

            if (string.IsNullOrWhiteSpace(Concentracao))
                _inconformidades.Add(new RegraInvalida("Concentração não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Concentracao)));

            // Observacoes and Orientacao are optional; only their length is limited, to 3000 and
            // 2000 characters.
            if (Observacoes?.Length > 3000)
                _inconformidades.Add(new RegraInvalida("Observações não pode ultrapassar 3000 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Observacoes)));

            if (Orientacao?.Length > 2000)
                _inconformidades.Add(new RegraInvalida("Orientação não pode ultrapassar 2000 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.Orientacao)));
        }

        /// <summary>
        /// A recipe is unique by product, culture and application type, and excluding its own Cod
        /// lets an update pass. Example: product 14, culture 2 and type 1 already stored as recipe
        /// 8. Saving recipe 8 again passes, while a new recipe with those values fails.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var q =
                from rec in _db.agrotoxico_TAB_Receita
                where
                    rec.Cod != this.Cod
                    && rec.CodProdutos == this.CodProdutos
                    && rec.CodCulturas == this.CodCulturas
                    && rec.CodTiposAplicacaoAgrotoxicos == this.CodTiposAplicacaoAgrotoxicos
                select rec;

            // Any() stops at the first match instead of counting every duplicate.
            if (q.Any())
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Receita já está cadastrada para a cultura/aplicação."),
                    ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.CodCulturas)));
                // The second inconformity has an empty message. It ties the same failure to
                // CodTiposAplicacaoAgrotoxicos, so both fields are reported with a single text.
                _inconformidades.Add(new RegraInvalida(string.Empty,
                    ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_Receita>(x => x.CodTiposAplicacaoAgrotoxicos)));
            }
        }

        #endregion
    }
}
