using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public enum Situacao
    {
        [Description("Ativos")]
        Ativos = 1,
        [Description("Inativos")]
        Inativos = 2,
        [Description("Todos")]
        Todos = 3
    }
}
