/*
 * Link entity between a condition and a company that uses the same Validar entry point as the
 * other entities but has no rules of its own. Validar stores the validation type and context, then
 * runs the inherited Validar(). The insert and update hooks call AjustarCampos, ValidarCampos and
 * ValidarRegistroDuplicado in that order. All three are empty, as are the cancel and delete hooks,
 * so nothing here adds an inconformidade.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util.UI;
    using Jalritor.Util;

    public class TAB_CondicoesEmpresas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            this.Validar();
        }
        protected override void ValidarAoIncluir()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }
        protected override void ValidarAoAtualizar()
        {
            this.AjustarCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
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
        }
        private void ValidarRegistroDuplicado()
        {
        }

        /// <summary>
        /// The database generates Cod as an identity value.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        /// <summary>
        /// CodEmpresas is nullable while CodCondicoes is not, so a link row may exist without a
        /// company.
        /// </summary>
        public Nullable<int> CodEmpresas { get; set; }
        public int CodCondicoes { get; set; }

        public virtual TAB_Condicoes TAB_Condicoes { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }

        public TAB_CondicoesEmpresas()
        {
        }
    }
}
