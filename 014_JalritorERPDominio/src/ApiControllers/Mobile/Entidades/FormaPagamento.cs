/*
 * Numbering skips 2 and 3; Nenhuma is 0 and thus the default.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public enum FormaPagamento
    {
        Nenhuma = 0,
        Dinheiro = 1,
        Boleto = 4,
        APrazo = 5
    }
}
