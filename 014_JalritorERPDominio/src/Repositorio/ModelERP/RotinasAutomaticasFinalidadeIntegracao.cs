/*
 * States what an integration routine handles: collections (1) or payments (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RotinasAutomaticasFinalidadeIntegracao
    {
        [Description("Cobrança")]
        Cobranca = 1,

        [Description("Pagamentos")]
        Pagamentos = 2
    }
}
