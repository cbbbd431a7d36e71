/*
 * Lists vehicle fuel types. Single fuels use 1 to 3 and combinations start at 16, so the values 4
 * to 15 match no member.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoCombustivel
    {
        [Description("Álcool")]
        Alcool = 1,
        [Description("Gasolina")]
        Gasolina = 2,
        [Description("Diesel")]
        Diesel = 3,
        [Description("Álcool/Gasolina")]
        AlcoolGasolina = 16,
        [Description("Álcool/Gasolina/GNV")]
        AlcoolGasolinaGNV = 17,
        [Description("Gasolina/Elétrico")]
        GasolinaEletrico = 18
    }
}
