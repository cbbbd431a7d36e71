using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record E3 identifies the fiscal equipment and the moment of the stock position. Only the
    /// formatted strings are serialized; the raw DateTime and TimeSpan stay internal.
    /// </summary>
    public class RegistroE3
    {
        /// <summary>
        /// Número de Fabricação do ECF
        /// </summary>
        public string NumeroFabricacaoECF { get; set; }
        /// <summary>
        /// Flag que Indica se o Registro Diz Respeito a Memória Fiscal
        /// </summary>
        public bool MFAdicional { get; set; }
        /// <summary>
        /// Tipo do Equipamento ECF (PAF-ECF Padrao 4.9.3-Pag.27)
        /// </summary>
        public string TipoECF { get; set; }
        /// <summary>
        /// Nome da Marca do ECF
        /// </summary>
        public string MarcaECF { get; set; }
        /// <summary>
        /// Nome do Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Data de Emissão do Estoque, Formatado yyyymmdd
        /// </summary>
        public string DataEstoque
        {
            // Formatting is done on read, so setting DataDoEstoque is the only way to change what
            // is sent.
            get { return FormatHelper.Data(this.DataDoEstoque); }
        }
        /// <summary>
        /// Data do Estoque
        /// </summary>
        [JsonIgnore]
        public System.DateTime DataDoEstoque { get; set; }
        /// <summary>
        /// Hora de Emissão do Estoque, Formatado hhmm
        /// </summary>
        public string HoraEstoque
        {
            // Derived from HoraDoEstoque on every read; it has no setter of its own.
            get { return FormatHelper.HoraMinuto(this.HoraDoEstoque); }
        }
        /// <summary>
        /// Hora do Estoque
        /// </summary>
        [JsonIgnore]
        public System.TimeSpan HoraDoEstoque { get; set; }
    }
}
