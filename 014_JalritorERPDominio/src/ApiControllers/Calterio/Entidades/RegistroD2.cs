/*
 * Header of one DAV as sent in JSON: issuer CNPJ, padded number, date, title, total and client
 * data. The raw number and the linking keys are JSON-ignored.
 */
using Newtonsoft.Json;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    public class RegistroD2
    {
        public string CNPJ { get; set; }

        /// <summary>
        /// Zero-pads the number to ten characters, so 123 becomes "0000000123". A null number gives
        /// ten zeros.
        /// </summary>
        public string NumeroDAV { get { return _NumeroDAV.ToString().PadLeft(10, '0'); } }

        public DateTime? DataInclusao { get; set; }

        public string Titulo { get; set; }

        public decimal ValorTotal { get; set; }

        public string NomeCliente { get; set; }

        public string DocumentoCliente { get; set; }

        public int QuantidadeRegistrosEvidencia { get; set; }

        [JsonIgnore]
        public int? _NumeroDAV { get; set; }

        [JsonIgnore]
        public int? ChaveTAB_Notas { get; set; }

        [JsonIgnore]
        public int? ChaveDAV { get; set; }

        [JsonIgnore]
        public int? ChaveDAVItens { get; set; }

        [JsonIgnore]
        public int? ChaveTAB_Clientes { get; set; }
    }
}
