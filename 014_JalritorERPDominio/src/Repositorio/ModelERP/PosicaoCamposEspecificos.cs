/*
 * Places custom fields on the left (1) or the right (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum PosicaoCamposEspecificos
    {
        [Description("Esquerda")]
        Esquerda = 1,
        [Description("Direita")]
        Direita = 2
    }
}
