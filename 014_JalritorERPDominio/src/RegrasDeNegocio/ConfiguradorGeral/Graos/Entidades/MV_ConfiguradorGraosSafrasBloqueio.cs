/*
 * Read-only row of the block listing, with the company description already resolved.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Entidades
{
    public class MV_ConfiguradorGraosSafrasBloqueio
    {
        public int Cod { get; set; }
        public int? CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public int Safra { get; set; }
    }
}
