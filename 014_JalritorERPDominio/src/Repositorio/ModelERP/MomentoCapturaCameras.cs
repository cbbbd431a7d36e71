/*
 * Sets when cameras capture during weighing: at both weighings (1), only the initial one, or only
 * the final one.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum MomentoCapturaCameras
    {
        [Description("Ambos")]
        Ambos = 1,
        [Description("Pesagem Inicial")]
        PesagemInicial = 2,
        [Description("Pesagem Final")]
        PesagemFinal = 3
    }
}
