/*
 * Two plain data holders: one pairs a code with a description, the other carries a route's fields,
 * including origin and destination city codes, a decimal distance and two flags.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Entidades
{
    public class MV_RotasCidades
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }

    public class MV_Rotas
    {
        public int Cod { get; set; }
        public bool Ativo { get; set; }
        public string Descricao { get; set; }
        public int CodCidadesOrigem { get; set; }
        public int CodCidadesDestino { get; set; }
        public decimal Distancia { get; set; }
        public bool Editar { get; set; }
    }
}
