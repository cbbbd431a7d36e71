/*
 * Flat model of a value range between ValorInicial and ValorFinal, owned by an approval group or a
 * user.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Entidades
{
    public class MV_FaixasValores
    {

        public int Cod { get; set; }

        public int CodGruposAprovacoes { get; set; }

        public int CodUsuarios { get; set; }

        public decimal ValorInicial { get; set; }

        public decimal ValorFinal { get; set; }
    }
}
