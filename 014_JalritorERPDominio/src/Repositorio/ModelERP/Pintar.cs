/*
 * Picks what a highlight colours: the cell, the whole row, or the font.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum Pintar
    {
        [Description("Célula")]
        Celula = 1,
        [Description("Linha")]
        Linha = 2,
        [Description("Fonte")]
        Fonte = 3
    }
}
