/*
 * Plain record of one inventory or gross revenue line, an int Item, a decimal Valor and a
 * Descricao.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.DIME.Entidades
{
    public class ResumoInventarioReceitaBruta
    {
        public ResumoInventarioReceitaBruta()
        {

        }
        public int Item { get; set; }

        public decimal Valor { get; set; }

        public string Descricao { get; set; }
    }
}
