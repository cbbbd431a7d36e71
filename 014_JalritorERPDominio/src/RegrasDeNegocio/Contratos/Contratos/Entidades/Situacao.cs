using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    public enum Situacao
    {
        [Description("Ativos")]
        Ativos = 1,
        [Description("Inativos")]
        Inativos = 2,
        [Description("Cancelados")]
        Cancelados = 3,
        [Description("Todos")]
        Todos = 4
    }
}
