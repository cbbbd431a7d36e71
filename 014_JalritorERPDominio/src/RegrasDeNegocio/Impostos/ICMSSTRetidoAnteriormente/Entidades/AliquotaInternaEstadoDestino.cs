/*
 * Pairs a company key with an internal tax rate for the destination state.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ICMSSTRetidoAnteriormente.Entidades
{
    public class AliquotaInternaEstadoDestino
    {
        public int CodEmpresas { get; set; }
        public decimal Aliquota { get; set; }
    }
}
