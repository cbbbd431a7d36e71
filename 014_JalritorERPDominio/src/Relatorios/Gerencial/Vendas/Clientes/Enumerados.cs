
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes
{
    public class Enumerados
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
