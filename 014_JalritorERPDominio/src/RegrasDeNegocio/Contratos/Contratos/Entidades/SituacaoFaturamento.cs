using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    public enum SituacaoFaturamento
    {
        [Description("Todos")]
        Todos = 1,
        [Description("À Faturar")]
        AFaturar = 2
    }

}
