/*
 * Identifies which hierarchy level the city sales panel is showing and how it indents each level.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Cidades
{
    public class Enumerados
    {
        public enum NivelGrid
        {
            Estados = 0,
            Cidades = 1,
            GrupoEconomico = 2,
            Clientes = 3,
            Produtos = 4
        }
    }
}
