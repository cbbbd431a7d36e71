/*
 * Picks the footer summary for a column: sum, average, count, or overall goal as a percentage.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum Rodape
    {
        [Description("Soma")]
        Soma = 1,
        [Description("Média")]
        Media = 2,
        [Description("Contagem")]
        Contagem = 3,
        [Description("Meta Geral %")]
        MetaGeral = 4
    }
}
