/*
 * Numbers the tabs of a customer management view from 1 to 4, each with a display label. No member
 * has the default value 0.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum GerencialClientesGuia
    {
        [Description("Rank")]
        Rank = 1,
        [Description("Potencial Vendas")]
        PotencialVendas = 2,
        [Description("Cidades")]
        Cidades = 3,
        [Description("Limite crédito")]
        LimiteCredito = 4,
    }
}
