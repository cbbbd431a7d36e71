/*
 * Unit for a weight: grams or kilograms. Value 0 means not informed and is the default.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum UnidadeMedidaPeso
    {
        [Description("Não informado")]
        NaoInformado = 0,
        [Description("Gramas")]
        Gramas = 1,
        [Description("KG")]
        KG = 2
    }
}
