/*
 * Links a PDV to a Vero/Banrisul card terminal by posting the device token, merchant document
 * number and PDV token to apiDeviceLink.php. The raw response text is returned, and any failure is
 * rethrown as RegraDeNegocioException with the original message.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Integracoes.POS.VeroBanrisul.Model;
using System;
using Jalritor.Integracoes.POS.Entidades;

namespace Jalritor.Integracoes.POS.VeroBanrisul.Metodos
{
    public class VincularPDVMaquininha
    {
        private readonly string _baseUrl = "https://pdv.verostore.com.br:443/";

        private ParametrosSolicitarPagamento _parametros;

        public VincularPDVMaquininha(ParametrosSolicitarPagamento parametros)
        {
            _parametros = parametros;
        }

        public string Vincular()
        {
            try
            {
                var result = new Comunicacao(_baseUrl, "apiDeviceLink.php", "")
                    .PostJsonAsync(MontaJson(), null);
                return result;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Only these three fields are sent. The remaining parameters are not used by this call.
        /// </summary>
        private string MontaJson()
        {
            var request = new ApiDeviceLinkRequest
            {
                deviceToken = _parametros.DeviceToken,
                merchantDocumentNumber = _parametros.MerchantDocumentNumber,
                pdvToken = _parametros.PDVToken
            };

            var json = JsonHelper.SerializeObject(request);
            return json;
        }
    }
}
