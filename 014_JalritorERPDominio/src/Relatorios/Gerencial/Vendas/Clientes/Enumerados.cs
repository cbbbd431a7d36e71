
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes
{
    /// <summary>
    /// The sales panel's option sets (Agrupamento, AnaliseProdutos ...) with this panel's own grid
    /// levels.
    /// </summary>
    public class Enumerados : global::Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados
    {

        /// <summary>
        /// Same level values as the activity panel, except that level 0 is GrupoEconomico.
        /// </summary>
        public enum NivelGrid
        {
            GrupoEconomico = 0,


            Clientes = 1,


            Produtos = 2
        }
    }
}
