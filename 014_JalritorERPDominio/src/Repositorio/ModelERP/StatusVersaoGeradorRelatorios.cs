/*
 * Marks a report-generator version as inactive, in production, in homologation, or being edited,
 * numbered 1 to 4.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum StatusVersaoGeradorRelatorios
    {
        [Description("Inativo")]
        Inativo = 1,

        [Description("Em Produção")]
        Producao = 2,

        [Description("Em Homologação")]
        Homologacao = 3,

        [Description("Em Edição")]
        Edicao = 4
    }
}
