/*
 * Links a container to a storage (armazenagem) record of a Comex process through two foreign-key
 * codes and their navigation properties. The public Validar stores the validation type and
 * database context and runs the inherited Validar(). All four overrides and the helpers they call
 * are empty, so nothing in this class records an inconformity.
 */
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ComexProcessosArmazenagemContainer : EntidadeRN, IEntidade
    {

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #region Métodos Overrides

        protected override void ValidarAoIncluir()
        {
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

        #region Cod

        public int Cod { get; set; }

        #endregion Cod

        #region CodContainer

        /// <summary>
        /// Together with CodArmazenagem, this identifies which container belongs to which storage
        /// entry. No check here requires either code to be non-zero.
        /// </summary>
        public int CodContainer { get; set; }

        #endregion CodContainer

        #region CodArmazenagem

        public int CodArmazenagem { get; set; }

        #endregion CodArmazenagem

        #region TAB_ComexProcessosArmazenagem

        public virtual TAB_ComexProcessosArmazenagem TAB_ComexProcessosArmazenagem { get; set; }

        #endregion TAB_ComexProcessosArmazenagem

        #region TAB_ComexProcessosContainer
        
        public virtual TAB_ComexProcessosContainer TAB_ComexProcessosContainer { get; set; }

        #endregion TAB_ComexProcessosContainer

        #region Validações


        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
        }

        #endregion Validações
    }
}
