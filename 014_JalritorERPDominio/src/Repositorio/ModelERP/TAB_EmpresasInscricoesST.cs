/*
 * Holds a company's state-specific ST registration (InscricaoEstadualST per UF, linked by
 * CodEmpresas). Validar stores the validation type and context and calls the base Validar(). No
 * audit entry is written. Insert and update share a chain of three private steps, and all three
 * are currently empty, so no rule is ever reported for this entity.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Jalritor.Util;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_EmpresasInscricoesST : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            Validar();
        }
        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        /// <summary>
        /// Any check added to these steps affects insert and update alike, because
        /// ValidarAoAtualizar calls the same three methods in the same order.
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

        /// <summary>
        /// Deletion adds no rule, so a company's ST registration can be removed without checks
        /// here.
        /// </summary>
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
        }
        #endregion Validar Campos

        #region ValidarRegistroDuplicado
        private void ValidarRegistroDuplicado()
        {
        }

        #endregion ValidarRegistroDuplicado

        public int Cod { get; set; }
        /// <summary>
        /// CodEmpresas is a non-nullable int, so the row always carries a company code, 0 if never
        /// set.
        /// </summary>
        public int CodEmpresas { get; set; }
        public string InscricaoEstadualST { get; set; }
        public string UF { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
