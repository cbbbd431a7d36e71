/*
 * Lightweight list row carrying only the key and description of a card-reconciler routine.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes.Entidades
{
    public class MV_ConsultaRotinasAutomaticasConciliadorasCartoes
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
