using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R01 identifies the fiscal equipment, the taxpayer and the file sequence. The
    /// installation date and time are nullable and are serialized through FormatHelper, so how a
    /// null value is written depends on that helper.
    /// </summary>
    public class RegistroR01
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
        /// Tipo do ECF (PAF-ECF Padrao 4.9.3-Pag.27)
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
        /// Versão do ECF
        /// </summary>
        public string VersaoECF { get; set; }
        /// <summary>
        /// Data de Instalacao da Aplicação Homologada
        /// </summary>
        public string DataInstalacaoSoftwareBasico 
        { 
            // Computed from the nullable backing property on each read; it has no setter.
            get { return FormatHelper.Data(this._DataInstalacaoSoftwareBasico); }
        }

        /// <summary>
        /// Data de Instalação da Aplicação Homologada
        /// </summary>
        [JsonIgnore]
        public DateTime? _DataInstalacaoSoftwareBasico { get; set; }
        /// <summary>
        /// Hora de Instalacao da Aplicação Homologada
        /// </summary>
        public string HoraInstalacaoSoftwareBasico
        {
            // Unlike E3, which sends hours and minutes, this field includes seconds.
            get { return FormatHelper.HoraMinutoSegundo(this._HoraInstalacaoSoftwareBasico); }
        }

        /// <summary>
        /// Hora de Instalacao da Aplicação Homologada
        /// </summary>
        [JsonIgnore]
        public TimeSpan? _HoraInstalacaoSoftwareBasico { get; set; }
        /// <summary>
        /// Número Sequencial do Arquivo, reiniciando em “1” para cada dia e crescente no arquivo criado corrente 
        /// </summary>
        public int NumeroSequencial { get; set; }
        /// <summary>
        /// Informe o N.º Inscrição no CNPJ / MF XXXXXXXXXXXXXX
        /// </summary>
        public string CNPJ { get; set; }
        /// <summary>
        /// Informe o N.º Inscrição Estadual do estabelecimento emitente.
        /// </summary>
        public string InscricaoEstadual { get; set; }
    }
}
