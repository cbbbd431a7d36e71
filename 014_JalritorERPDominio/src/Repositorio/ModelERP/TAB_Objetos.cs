/*
 * Describes an object with a description and a serial number, optionally tied to a client and to
 * an object configuration. The validation hooks follow the common pattern, but AjustarCampos and
 * ValidarCampos are empty. Validating it on insert, update, cancel or delete therefore adds
 * nothing.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Objetos : EntidadeRN, IEntidade
    {
        #region Interface
        /// <summary>
        /// Sets the inherited kind and context before the inherited Validar() runs.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
        #endregion

        #region Sobrescritas
        protected override void ValidarAoIncluir()
        {
            // Both steps are empty, so no field is normalized or checked here.
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }
        #endregion

        #region Métodos 
        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }
        #endregion

        public int Cod { get; set; }
        public int? CodObjetosConfiguracao { get; set; }
        public int? CodClientes { get; set; }
        public string Descricao { get; set; }
        public string NumeroSerie { get; set; }
        /// <summary>
        /// Ativo is nullable, so an object may be neither active nor inactive.
        /// </summary>
        public bool? Ativo { get; set; }

        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_ObjetosConfiguracao TAB_ObjetosConfiguracao { get; set; }
    }
}
