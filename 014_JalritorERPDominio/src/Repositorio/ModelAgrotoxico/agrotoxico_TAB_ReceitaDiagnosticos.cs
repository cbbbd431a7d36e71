/*
 * Holds one diagnosis line of a recipe and validates it before saving: dosage, units, timing,
 * maximum applications and an optional user. Validar(tipo, db) sets the inherited validation type
 * and context, runs the inherited Validar(), then audits only non-include actions on lines linked
 * to a recipe. Include and update null a zero recipe code on user-owned lines, then check dosage,
 * both units, the diagnosis and the Epoca length. No duplicate check is done. Deletion is refused
 * while note items, order items or agronomic recommendations reference the line.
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

    public class agrotoxico_TAB_ReceitaDiagnosticos : EntidadeRN, Util.UI.IEntidade
    {
        /// <summary>
        /// Epoca starts as "" because ValidarCampos reads Epoca.Length without a null check. The
        /// recommendations set starts empty for a new line.
        /// </summary>
        public agrotoxico_TAB_ReceitaDiagnosticos()
        {
            this.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes = new HashSet<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes>();
            Epoca = string.Empty;
        }

        #region " Campos "

        public int Cod { get; set; }

        public int? CodUsuarios { get; set; }

        public int? CodReceita { get; set; }

        public decimal Dosagem { get; set; }

        public int CodDiagnosticos { get; set; }

        public int? CodUnidadesMedidasAreaTratar { get; set; }

        public int? CodUnidadesMedidasDosagem { get; set; }

        public string Epoca { get; set; }

        public int? CodReceitaDiagnosticoIntegracaoReceituarioPortal { get; set; }

        public int? QuantidadeMaximaAplicacoes { get; set; }


        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        public virtual agrotoxico_TAB_Receita agrotoxico_TAB_Receita { get; set; }

        public virtual agrotoxico_TAB_Diagnosticos agrotoxico_TAB_Diagnosticos { get; set; }

        public virtual agrotoxico_TAB_UnidadesMedidas agrotoxico_TAB_UnidadesMedidas_AreaTratar { get; set; }

        public virtual agrotoxico_TAB_UnidadesMedidas agrotoxico_TAB_UnidadesMedidas_Dosagem { get; set; }

        public virtual ICollection<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes> agrotoxico_TAB_ReceitaAgronomicaRecomendacoes { get; set; }

        #endregion

        #region " Métodos Públicos "

        /// <summary>
        /// Realiza a validação do objeto.
        /// </summary>
        /// <param name="tipoDeValidacao">Tipo de validação.</param>
        /// <param name="db">Objeto de contexto do DB.</param>
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // Includes are not audited here. Other actions are audited only when a recipe is
            // linked, either by CodReceita > 0 (null compares false) or by the navigation object.
            // The product code comes from the loaded recipe, or is "" when only CodReceita is set.
            // It is cast to object so both ternary branches share a type.
            if (auditoriaAcao != Auditoria.Acao.Incluiu && (CodReceita > 0 || agrotoxico_TAB_Receita != null) )
            {
                /* Gravar Auditoria */
                new Auditoria(_db).Gravar(auditoriaAcao,
                    string.Format("{0} diagnóstido da receita. [{1}, {2}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), Cod.ToString(), (agrotoxico_TAB_Receita != null ? (object)agrotoxico_TAB_Receita.CodProdutos : string.Empty)),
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
            // All three references are checked independently, so a line used by both notes and
            // orders gets two inconformities. Each query matches on this line's Cod.
            if (_db.TAB_NotasItens.Where(x => x.CodReceitaDiagnosticos == Cod).Any())
                _inconformidades.Add(new RegraInvalida("Não é permitido excluir o diagnóstico porque exitem notas emitidas."));

            if (_db.TAB_PedidosItens.Where(x => x.CodReceitaDiagnosticos == Cod).Any())
                _inconformidades.Add(new RegraInvalida("Não é permitido excluir o diagnóstico porque exitem pedidos emitidos."));

            if (_db.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes.Where(x => x.CodReceitaDiagnosticos == Cod).Any())
                _inconformidades.Add(new RegraInvalida("Não é permitido excluir o diagnóstico porque exitem receitas emitidas."));

        }

        /// <summary>
        /// Example: CodUsuarios 7 with CodReceita 0 leaves CodReceita null. A null CodUsuarios
        /// compares false, so a CodReceita of 0 stays 0.
        /// </summary>
        private void AjustarCampos()
        {
            // O CodReceita deve ser nulo quando o receituário está em digitação.
            if (CodUsuarios > 0 && CodReceita == 0)
                CodReceita = null;
        }

        private void ValidarCampos()
        {
            // Zero and negative dosages both count as not informed.
            if (Dosagem <= 0)
                _inconformidades.Add(new RegraInvalida("Dosagem não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_ReceitaDiagnosticos>(x => x.Dosagem)));

            // The nullable unit codes go through ConversorHelper.Int before the positive check,
            // and both units are required.
            if (Evvavex.Util.ConversorHelper.Int(CodUnidadesMedidasDosagem) <= 0)
                _inconformidades.Add(new RegraInvalida("Unidade da Dosagem não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_ReceitaDiagnosticos>(x => x.CodUnidadesMedidasDosagem)));

            if( CodDiagnosticos <= 0)
                _inconformidades.Add(new RegraInvalida("Diagnóstico não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_ReceitaDiagnosticos>(x => x.CodDiagnosticos)));

            if (Evvavex.Util.ConversorHelper.Int(CodUnidadesMedidasAreaTratar) <= 0)
                _inconformidades.Add(new RegraInvalida("Área Tratar não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_ReceitaDiagnosticos>(x => x.CodUnidadesMedidasAreaTratar)));

            // This is the same 2000-character limit the recipe applies to its own Epoca.
            if (Epoca.Length > 2000)
                _inconformidades.Add(new RegraInvalida("Época não pode ultrapassar 2000 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<agrotoxico_TAB_ReceitaDiagnosticos>(x => x.Epoca)));

        }

        /// <summary>
        /// Empty, so no uniqueness is checked for a diagnosis line on include or update.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {

        }

        #endregion
    }
}
