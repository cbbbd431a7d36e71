/*
 * Adjustment kinds whose int values are the character codes of 'A', 'S' and 'E'.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public enum TipoAcertoEstoque
    {
        Acerto = 'A',
        Saida = 'S',
        Entrada = 'E'
    }
}
