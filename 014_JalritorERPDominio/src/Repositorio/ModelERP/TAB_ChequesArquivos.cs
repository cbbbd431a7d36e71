/*
 * Holds a file attached to a cheque, with a description, the file value and an optional user.
 * Every validation hook is empty, so Validar only stores the validation type and context and calls
 * the base Validar(). Unlike several neighbouring entities, it writes no audit entry.
 */
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ChequesArquivos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Both fields are set before the base Validar() runs, following the same order as the
            // other entities.
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            Validar();
        }
        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        protected override void ValidarAoIncluir()
        {
        }
        protected override void ValidarAoAtualizar()
        {
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {

        }
        #endregion Toda validação que o objeto deve fazer ao incluir ou atualizar

        /// <summary>
        /// The database generates Cod on insert.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodCheques { get; set; }
        public int? CodUsuarios { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }

        public virtual TAB_Cheques TAB_Cheques { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
