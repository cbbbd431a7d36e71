/*
 * Four process kinds with implicit values 0 to 3, EmissaoNotaFiscal being the default.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ICMSSTRetidoAnteriormente.Enumerados
{
    public enum TipoProcesso
    {
        EmissaoNotaFiscal,
        RetornaNotaAnteriorICMSST,
        RetornaCadastroICMSSTRetidoAnteriormente,
        InventarioICMSST
    }
}
