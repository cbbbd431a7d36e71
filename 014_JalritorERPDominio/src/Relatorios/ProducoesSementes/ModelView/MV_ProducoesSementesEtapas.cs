/*
 * Holds one stage of a seed production with its code, description and decimal quantity.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.ProducoesSementes.ModelView
{
    public class MV_ProducoesSementesEtapas
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public decimal Quantidade { get; set; }
    }
}
