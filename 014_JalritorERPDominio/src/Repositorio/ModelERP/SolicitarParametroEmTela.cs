/*
 * Answers whether a parameter is asked for on screen. Yes is 1 and no is 2, not a 0/1 flag.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum SolicitarParametroEmTela
    {
        [Description("Sim")]
        Sim = 1,
        [Description("Não")]
        Nao = 2
    }
}
