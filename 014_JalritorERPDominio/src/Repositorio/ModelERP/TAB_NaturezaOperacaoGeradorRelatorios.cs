/*
 * Links a natureza de operação to a report generator record by their two keys. It follows the same
 * validation pattern as the other entities. However, the adjustment, field and duplicate steps all
 * have empty bodies, so validating it never adds an issue of its own. Nothing prevents the same
 * pair from being linked twice at this level.
 */
using Jalritor.EFDReinf.Entidade;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_NaturezaOperacaoGeradorRelatorios : EntidadeRN, Util.UI.IEntidade
    {
        /// <summary>
        /// Stores the kind and the context for the inherited Validar(), as the other entities do.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #region Sobrescrita
        protected override void ValidarAoAtualizar()
        {
            // The three steps called here are empty, so update and insert currently add no issues.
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

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }
        #endregion

        #region Privated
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

        public int Cod { get; set; }
        public int CodNaturezaOperacao { get; set; }
        /// <summary>
        /// Plain int keys; a value of 0 is not rejected here.
        /// </summary>
        public int CodGeradorRelatorio { get; set; }

        public virtual TAB_GeradorRelatorios TAB_GeradorRelatorios { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
    }
}
