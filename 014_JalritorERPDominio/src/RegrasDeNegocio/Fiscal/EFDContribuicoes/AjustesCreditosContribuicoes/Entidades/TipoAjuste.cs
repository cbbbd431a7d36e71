/*
 * Credit or contribution adjustment, with byte as the underlying type and values 1 and 2; the
 * default 0 names neither.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes.Entidades
{
    public enum TipoAjuste : byte
    {
        [Description("Crédito")]
        Credito = 1,

        [Description("Contribuição")]
        Contribuicao = 2,
    }
}
