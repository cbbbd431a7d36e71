/*
 * Carries settings for the API response; the sending start date is kept raw in a JSON-ignored
 * field and published only as a formatted string.
 */
using System;
using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    public class Configuracoes
    {
        public string DataInicioEnvioArquivosPAF
        {
            get
            {
                // The nullable date goes through ToString before being handed to the formatter.
                return FormatHelper.DataHora(_DataInicioEnvioArquivosPAF.ToString());
            }
        }

        public int? CodConsumidorFinal { get; set; }

        public int? CodVendedorPadrao { get; set; }

        [JsonIgnore]
        public DateTime? _DataInicioEnvioArquivosPAF { get; set; }
    }
}
