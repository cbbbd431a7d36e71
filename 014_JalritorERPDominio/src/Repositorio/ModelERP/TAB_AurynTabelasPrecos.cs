/*
 * Holds the mapping from an internal price-table type (CodProdutosPrecosTipos) to a
 * TabelaPrecoAuryn text value. Validar stores the validation type and context, runs the base
 * validation, and then writes an audit entry. Insert and update run the same three-step chain, but
 * only ValidarCampos adds rules: a price type is required, and the text must be non-blank and at
 * most 300 characters.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_AurynTabelasPrecos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // _tipoDeValidacao and _db are assigned before the base Validar() is called, because
            // the validation hooks below depend on them.
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            Validar();

            #region Auditoria

            Auditoria auditoria = new Auditoria(_db);

            // The verb is Excluiu only when auditoriaAcao is Excluiu and Gravou for every other
            // action, giving for example "Gravou Configuração de Tabela de Preço " with a trailing
            // space.
            string descricao = String.Format("{0} Configuração de Tabela de Preço ",
                                                             (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"));

            // The entry is filed under "Configurações Auryn", with this row's Cod as text for its
            // key.
            auditoria.Gravar(auditoriaAcao, descricao, "Configurações Auryn", this.Cod.ToString());

            #endregion Auditoria
        }


        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        /// <summary>
        /// AjustarCampos and ValidarRegistroDuplicado are empty, so ValidarCampos alone decides
        /// what is reported on insert and on update.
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
            // Zero is the int default and is treated as no price type chosen.
            if (this.CodProdutosPrecosTipos == 0)
                _inconformidades.Add(new RegraInvalida("Tabela de Preço não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_AurynTabelasPrecos>(x => x.CodProdutosPrecosTipos)));

            // Null, empty or whitespace-only text is rejected first. The length is checked only
            // when text is present, so 300 characters pass and 301 fail.
            if (string.IsNullOrWhiteSpace(this.TabelaPrecoAuryn))
                _inconformidades.Add(new RegraInvalida("Tabela de Preço Auryn não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_AurynTabelasPrecos>(x => x.TabelaPrecoAuryn)));
            else
                if (this.TabelaPrecoAuryn.Length > 300)
                _inconformidades.Add(new RegraInvalida("A Tabela de Preço Auryn deve ter no máximo 300 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_AurynTabelasPrecos>(x => x.TabelaPrecoAuryn)));
        }
        #endregion Validar Campos

        #region ValidarRegistroDuplicado
        private void ValidarRegistroDuplicado()
        {
        }
        #endregion ValidarRegistroDuplicado

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public string TabelaPrecoAuryn { get; set; }

        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
    }
}
