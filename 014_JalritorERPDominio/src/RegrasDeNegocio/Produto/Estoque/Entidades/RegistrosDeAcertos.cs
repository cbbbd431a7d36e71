/*
 * Whether adjustment records are kept (NaoRemover, 0 and the default) or all removed (1).
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public enum RegistrosDeAcertos
    {
        [Description("Não Remover")]
        NaoRemover = 0,
        [Description("Remover Todos")]
        RemoverTodos = 1
    }
}
