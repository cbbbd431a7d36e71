/*
 * Represents an interaction on a pre-sale, with user, pre-sale, date, status and text, and plugs
 * it into the shared validation flow. Validar records the kind and context, then runs the
 * inherited validation. Insert and update call AjustarCampos, ValidarCampos and
 * ValidarRegistroDuplicado in that order, but all three are empty, so this class adds no
 * inconformidade.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using EnumHelper = Evvavex.Util.EnumHelper;
using ReflectionHelper = Evvavex.Util.ReflectionHelper;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public class TAB_PreVendaInteracoes : EntidadeRN, IEntidade
    {

        #region Propriedades

        /// <summary>
        /// Marked as an identity column, so the database assigns Cod when the row is inserted.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodPreVenda { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<int> Status { get; set; }
        public string Texto { get; set; }

        #endregion

        #region IEntidade

        public void Validar(Jalritor.Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
        }

        #endregion

        #region Métodos de Validação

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
        /// <summary>
        /// Empty: Texto, Data and Status have no required-value rule.
        /// </summary>
        private void ValidarCampos()
        {
        }

        private void ValidarRegistroDuplicado()
        {
        }

        #endregion
    }
}
