/*
 * Ranks a purchase request's priority. Nenhum (0) has no Description, unlike Normal, Urgente and
 * Critico.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum RequisicoesComprasPrioridade
    {
        Nenhum = 0,
        [Description("Normal")]
        Normal = 1,
        [Description("Urgente")]
        Urgente = 2,
        [Description("Crítico")]
        Critico = 3,
    }
}
