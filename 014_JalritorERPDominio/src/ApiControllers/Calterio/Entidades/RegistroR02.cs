using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R02 describes one Z reduction. The serialized date fields are read-only projections
    /// of the underscored properties, which are JsonIgnore. DataMovimento uses a non-nullable
    /// DateTime, so a value that is never set sends DateTime.MinValue formatted.
    /// </summary>
    public class RegistroR02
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
        /// Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Número do Usuário PAF-ECF
        /// Fixo no 1
        /// </summary>
        public int NumeroUsuario { get; set; }
        /// <summary>
        /// Data Final da Impressão da Redução Z
        /// </summary>
        public string DataMovimento
        {
            // Derived from _DataMovimento; to change the sent value, set the backing property.
            get { return FormatHelper.Data(this._DataMovimento); }
        }
        /// <summary>
        /// Data do movimento
        /// </summary>
        [JsonIgnore]
        public DateTime _DataMovimento { get; set; }
        /// <summary>
        /// Número da Redução Z
        /// </summary>
        public int NumeroReducaoZ { get; set; }
        /// <summary>
        /// Contador Sequencial Geral de Ordem de Operação na Fita-Detalhe
        /// Filtros -> SI_COO and SI_COO é a referência aos registros R07 que foram impressos no dia.
        /// </summary>
        public int? ContadorOrdemOperacao { get; set; }
        /// <summary>
        /// Marcador de Reinício de Operação
        /// É Somado + 1 (Mais Um)
        /// </summary>
        public int? ContadorReinicioOperacao { get; set; }
        /// <summary>
        /// Data de Emissão
        /// </summary>
        public string DataEmissao
        {
            // The source value is nullable, unlike _DataMovimento.
            get { return FormatHelper.Data(_DataEmissao); }
        }
        /// <summary>
        /// Data de Emissão
        /// </summary>
        [JsonIgnore]
        public DateTime? _DataEmissao { get; set; }
        /// <summary>
        /// Hora de Emissão
        /// </summary>
        public string HoraEmissao
        {
            // Formatted with seconds, from a nullable TimeSpan.
            get { return FormatHelper.HoraMinutoSegundo(this._HoraEmissao); }
        }
        /// <summary>
        /// Hora de Emissão
        /// </summary>
        [JsonIgnore]
        public TimeSpan? _HoraEmissao { get; set; }
        /// <summary>
        /// Venda Bruta Diária Se Informado o ECF completará o valor Retirado
        /// </summary>
        public decimal? VendaBrutaDia { get; set; }
        /// <summary>
        /// Campo Fixo em False, informa se o desconto acrescimo incide sobre iss ou não.
        /// </summary>
        public bool IncideAcrescimoDescontoISS { get; set; }
    }
}
