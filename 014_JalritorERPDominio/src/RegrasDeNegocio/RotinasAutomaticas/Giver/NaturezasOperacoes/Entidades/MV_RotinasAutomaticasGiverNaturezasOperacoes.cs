/*
 * Flat row for one nature-of-operation link of a Giver routine. NaturezasOperacoes holds the "code
 * - description" label built by the query class.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes.Entidades
{
    public class MV_RotinasAutomaticasGiverNaturezasOperacoes
    {
        public int Cod { get; set; }
        public int CodNaturezasOperacoes { get; set; }
        public string NaturezasOperacoes { get; set; }
        public int CodRotinasAutomaticasGiver { get; set; }
        public int CodUsuarios { get; set; }
    }
}
