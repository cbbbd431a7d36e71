using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Integracoes.QionII.Entidades
{
    public enum SituacaoIntegrado
    {
        [Description("Integrado")]
        Integrado = 1,
        [Description("Não Integrado")]
        Nao_Integrado = 2,
        [Description("Todos")]
        Todos = 3
    }
}
