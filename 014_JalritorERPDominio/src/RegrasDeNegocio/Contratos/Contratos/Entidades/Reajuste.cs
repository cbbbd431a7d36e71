using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    public enum Reajuste
    {
        [Description("Todos")]
        Todos = 1,
        [Description("À Reajustar")]
        AReajustar = 2
    }

}
