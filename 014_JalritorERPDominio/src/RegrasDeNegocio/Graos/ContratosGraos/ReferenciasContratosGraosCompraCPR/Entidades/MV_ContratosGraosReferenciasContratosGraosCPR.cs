/*
 * Flat row returned by CarregarDados, combining a reference with its CPR contract and client; null
 * source values arrive as zero, except Cliente.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR.Entidades
{
    public class MV_ContratosGraosReferenciasContratosGraosCPR
    {
        public int Cod { get; set; }
        public int CodContratosGraos { get; set; }

        public int CodContratosGraosCPR { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public int Quantidade { get; set; }
        public decimal Preco { get; set; }
    }
}
