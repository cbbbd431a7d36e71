/*
 * Flat view of a freight configuration row for listing and saving; CodEmpresas 0 with a null
 * Empresa means no company.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes.Entidades
{
    public class MV_ConfiguradorFrete
    {
        public int Cod { get; set; }
        public decimal IntervaloInicialValor { get; set; }
        public decimal IntervaloFinalValor { get; set; }
        public decimal ValorFrete { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
    }
}
