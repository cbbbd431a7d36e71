/*
 * Two budget-document kinds numbered 1 and 2, so a default 0 names neither.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    public enum TipoDAV
    {
        OrdemServico = 1,
        Orcamento = 2
    }
}
