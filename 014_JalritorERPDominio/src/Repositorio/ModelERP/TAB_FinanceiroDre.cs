/*
 * Holds a description and its collection of TAB_IndicadoresNew rows. Validar stores the validation
 * type and database context, then runs the inherited Validar(). The insert and update hooks both
 * call the adjust, field and duplicate steps in that order.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_FinanceiroDre : EntidadeRN, IEntidade
    {
        public TAB_FinanceiroDre()
        {
            // The collection starts out as an empty set rather than null, so indicators can be
            // added to a new instance straight away.
            TAB_IndicadoresNew = new HashSet<TAB_IndicadoresNew>();
        }

        public int Cod { get; set; }
        public string Descricao { get; set; }
        public virtual ICollection<TAB_IndicadoresNew> TAB_IndicadoresNew { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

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

        #region Métodos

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
    }
}
