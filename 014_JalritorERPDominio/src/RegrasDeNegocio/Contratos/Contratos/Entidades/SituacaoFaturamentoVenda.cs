using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos.Entidades
{
    public enum SituacaoFaturamentoVenda
    {
        [Description("Não Faturados")]
        NaoFaturados = 1,
        [Description("Faturados")]
        Faturados = 2,
        [Description("Todos")]
        Todos = 3
        
    }

}
