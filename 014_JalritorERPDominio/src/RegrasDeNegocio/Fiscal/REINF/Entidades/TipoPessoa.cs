/*
 * Geral, Fisica and Juridica take implicit values 0, 1 and 2, so Geral is the default.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades
{
    public enum TipoPessoa
    {
        Geral,
        Fisica,
        Juridica
    }
}
