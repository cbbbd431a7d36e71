/*
 * Stores one filled-in value of a custom filter parameter for an automatic report-sending routine,
 * linking the two by their codes. Validar records the operation kind and context and runs the
 * inherited validation. The inclusion and update hooks call AjustarCampos and ValidarCampos, which
 * are both empty, so this class adds no rule. Unlike the sibling entities, it also writes no audit
 * entry.
 */
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

// ReSharper disable once CheckNamespace
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros : EntidadeRN, IEntidade
    {
        #region [ P R O P R I E D A D E S ]

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int CodRotinasAutomaticasEnvioRelatorios { get; set; }

        public int CodFiltrosParametrosPersonalizados { get; set; }

        /// <summary>
        /// The parameter's value is kept as a plain string, with no format or length checked here.
        /// </summary>
        public string Valor { get; set; }

        public virtual TAB_RotinasAutomaticasEnvioRelatorios TAB_RotinasAutomaticasEnvioRelatorios { get; set; }

        public virtual TAB_FiltrosParametrosPersonalizados TAB_FiltrosParametrosPersonalizados { get; set; }

        #endregion

        #region [ M E T O D O S ]
        #region [ V A L I D A Ç Õ E S ]

        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db) {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir() {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar() {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() {
        }

        protected override void ValidarAoExcluir() {

        }

        #endregion


        #region [ R E G R A S   D E   N E G O C I O ]

        private void AjustarCampos() {
        }

        private void ValidarCampos() {
        }

        #endregion
        #endregion
    }
}
