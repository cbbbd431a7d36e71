using System;
using Jalritor.ERP.Dominio.ApiControllers.Helpers;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// The body of the API's 400 answers: the error's message, its HTML list of failed rules
    /// turned into one pipe-separated line (see AjustaMensagemHelper).
    /// </summary>
    public static class ErrosAPI
    {
        public static string MontaRetorno(Exception ex)
        {
            return AjustaMensagemHelper.AjustaMensagemBadRequest(ex?.Message ?? string.Empty);
        }
    }
}
