/*
 * DAV kind: service order (1) or quote (2), with no Description labels.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    public enum TipoDAV
    {
        OrdemDeServico = 1,
        Orcamento = 2
    }
}
