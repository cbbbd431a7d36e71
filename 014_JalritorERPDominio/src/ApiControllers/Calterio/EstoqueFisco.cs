/*
 * Holds one stock submission record for JSON output, where each DateTime is hidden and shown
 * instead as a string through the Data extension.
 */
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Evvavex.Util;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    class EstoqueFisco
	{
		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
        /// <summary>
        /// The underscore properties are what callers set; the string getters read them on every
        /// access, so only the formatted text reaches the output.
        /// </summary>
        [JsonIgnore]
        public DateTime _DataReferencia { get; set; }
		public string DataReferencia { get { return _DataReferencia.Data(); } }
        [JsonIgnore]
        public DateTime? _DataEnvioFisco { get; set; }
		public string DataEnvioFisco { get { return _DataEnvioFisco.Data(); } }
		public string NomeArquivoEstoque { get; set; }
		public string NumeroRecibo { get; set; }
		/// <summary>
		/// Serialized as the enum's numeric value unless a converter is configured.
		/// </summary>
		public StatusEnvioEstoqueFisco StatusEnvio { get; set; }
		public string ArquivoBlocoXEstoque { get; set; }
        public string MensagemRetorno { get; set; }
    }
}
