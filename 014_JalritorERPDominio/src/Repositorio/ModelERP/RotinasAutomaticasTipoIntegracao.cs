/*
 * Tells whether an integration routine deals with a remittance (1) or a return (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RotinasAutomaticasTipoIntegracao
    {
        [Description("Remessa")]
        Remessa = 1,

        [Description("Retorno")]
        Retorno = 2
    }
}
