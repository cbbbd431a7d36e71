/*
 * Entity with an optional cancellation reason and a set of cargo insurance rows. Validar stores
 * the validation kind and context and runs the inherited Validar. The insert and update hooks call
 * helpers that add no checks here.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_MDFe : EntidadeRN, IEntidade
    {
        public TAB_MDFe()
        {
            // The insurance collection starts empty, so callers can add to it without a null
            // check.
            this.TAB_MDFeSeguroCarga = new HashSet<TAB_MDFeSeguroCarga>();
        }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            this.Validar();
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

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {

        }

        private void ValidarRegistroDuplicado()
        {

        }

        public int Cod { get; set; }
        /// <summary>
        /// Nullable, so a record may have no cancellation reason.
        /// </summary>
        public int? CodMotivoCancelamento { get; set; }

        public virtual TAB_Motivos TAB_Motivos { get; set; }
        public virtual ICollection<TAB_MDFeSeguroCarga> TAB_MDFeSeguroCarga { get; set; }
    }
}
