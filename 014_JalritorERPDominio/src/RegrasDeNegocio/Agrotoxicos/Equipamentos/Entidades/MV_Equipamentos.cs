/*
 * Holds an equipment's code and description for queries, lookups and saves.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos.Entidades
{
    public class MV_Equipamentos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
