/*
 * Stock adjustment kinds with fixed, non-sequential values, so a default 0 matches none.
 */
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades
{
    public enum TipoAcertoEstoque
    {
        Acerto = 65,
        Saida = 83,
        Entrada = 69
    }
}
