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
    /// Link between a cancellation configuration and one company, checked for missing keys and
    /// duplicates on insert and update.
    /// </summary>
    public class TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas : EntidadeRN, IEntidade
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
            if (CodEmpresas == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", nameof(CodEmpresas)));

            if (CodRotinasAutomaticasCancelamentoDocumentos == 0)
                _inconformidades.Add(new RegraInvalida("Configuração de cancelamento de documentos não informada.", nameof(CodRotinasAutomaticasCancelamentoDocumentos)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Rows with the same company and configuration count as duplicates; the row's own Cod is excluded so
            // that an update does not match itself.
            var empresa = _db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Where(emp => emp.Cod != Cod && emp.CodEmpresas == CodEmpresas && emp.CodRotinasAutomaticasCancelamentoDocumentos == CodRotinasAutomaticasCancelamentoDocumentos);
            // Count() runs as a database query through the context passed to Validar.
            if (empresa.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Empresa já adicionada para a configuração de cancelamento de documentos.", nameof(Cod)));
            }
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodRotinasAutomaticasCancelamentoDocumentos { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_RotinasAutomaticasCancelamentoDocumentos TAB_RotinasAutomaticasCancelamentoDocumentos { get; set; }
    }
}
