#pragma warning disable CS0809

using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Link between a cancellation configuration and one pre-sale status, checked for missing keys
    /// and duplicates on insert and update.
    /// </summary>
    public class TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus : EntidadeRN, IEntidade
    {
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

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {
            // Zero means the key is not set, and both keys must be filled.
            if (CodPreVendaStatus == 0)
                _inconformidades.Add(new RegraInvalida("Status não informado.", nameof(CodPreVendaStatus)));

            if (CodRotinasAutomaticasCancelamentoDocumentos == 0)
                _inconformidades.Add(new RegraInvalida("Configuração de cancelamento de documentos não informada.", nameof(CodRotinasAutomaticasCancelamentoDocumentos)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Rows with the same status and configuration count as duplicates; the row's own Cod is excluded so that
            // an update does not match itself.
            var status = _db.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Where(stat => stat.Cod != Cod && stat.CodPreVendaStatus == CodPreVendaStatus && stat.CodRotinasAutomaticasCancelamentoDocumentos == CodRotinasAutomaticasCancelamentoDocumentos);
            // Count() runs as a database query through the context passed to Validar.
            if (status.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Status já adicionado para a configuração de cancelamento de documentos.", nameof(Cod)));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodPreVendaStatus { get; set; }
        public int CodRotinasAutomaticasCancelamentoDocumentos { get; set; }        

        public virtual TAB_PreVendaConfiguradorStatus TAB_PreVendaConfiguradorStatus { get; set; }
        public virtual TAB_RotinasAutomaticasCancelamentoDocumentos TAB_RotinasAutomaticasCancelamentoDocumentos { get; set; }
    }
}
