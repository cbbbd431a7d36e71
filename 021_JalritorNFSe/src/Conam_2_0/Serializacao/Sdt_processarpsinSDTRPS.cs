/*
 * Holds the header of one RPS batch for XML serialization: period, issuer document, tax regime
 * fields and version. It also holds the nested Reg20 (the RPS entries) and Reg90 (the totals)
 * blocks. TransmitirNFSe fills it in GeraLote, then fills Reg20 and then Reg90, and the whole
 * object is serialized inside Sdt_processarpsin.
 */
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Conam_2_0.Serializacao
{
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class Sdt_processarpsinSDTRPS
    {

        /// <summary>
        /// The only value-typed header field, so it is always written, as 0 if never set, whereas
        /// the string fields are left out when null.
        /// </summary>
        private int anoField;

        /// <summary>
        /// Filled from DateTime.Month.ToString() without padding, so March becomes "3", not "03".
        /// </summary>
        private string mesField;

        /// <summary>
        /// The filler left-pads it with zeros to 14 characters, so an 11-digit CPF such as
        /// 12345678901 becomes 00012345678901.
        /// </summary>
        private string cPFCNPJField;

        /// <summary>
        /// DTIni and DTFin both receive the emission date formatted as yyyy_MM_dd, so the batch
        /// period spans that single day.
        /// </summary>
        private string dTIniField;

        private string dTFinField;

        private string tipoTribField;

        /// <summary>
        /// Set to an empty string by the filler, so it still appears in the XML as an empty element
        /// rather than being omitted.
        /// </summary>
        private string dtAdeSNField;

        /// <summary>
        /// Filled only when TipoTrib is "4" or "6", and set to an empty string otherwise.
        /// </summary>
        private string alqIssSN_IPField;

        private string versaoField;

        /// <summary>
        /// Reg20 must be assigned before Reg90 is filled, because the totals code reads
        /// Reg20.Reg20Item.Reg30 to count and sum the taxes.
        /// </summary>
        private Sdt_processarpsinSDTRPSReg20 reg20Field;

        private Sdt_processarpsinSDTRPSReg90 reg90Field;

        /// <remarks/>
        public int Ano
        {
            get
            {
                return this.anoField;
            }
            set
            {
                this.anoField = value;
            }
        }

        /// <remarks/>
        public string Mes
        {
            get
            {
                return this.mesField;
            }
            set
            {
                this.mesField = value;
            }
        }

        /// <remarks/>
        public string CPFCNPJ
        {
            get
            {
                return this.cPFCNPJField;
            }
            set
            {
                this.cPFCNPJField = value;
            }
        }

        /// <remarks/>
        public string DTIni
        {
            get
            {
                return this.dTIniField;
            }
            set
            {
                this.dTIniField = value;
            }
        }

        /// <remarks/>
        public string DTFin
        {
            get
            {
                return this.dTFinField;
            }
            set
            {
                this.dTFinField = value;
            }
        }

        /// <remarks/>
        public string TipoTrib
        {
            get
            {
                return this.tipoTribField;
            }
            set
            {
                this.tipoTribField = value;
            }
        }

        /// <remarks/>
        public string DtAdeSN
        {
            get
            {
                return this.dtAdeSNField;
            }
            set
            {
                this.dtAdeSNField = value;
            }
        }

        /// <remarks/>
        public string AlqIssSN_IP
        {
            get
            {
                return this.alqIssSN_IPField;
            }
            set
            {
                this.alqIssSN_IPField = value;
            }
        }

        /// <remarks/>
        public string Versao
        {
            get
            {
                return this.versaoField;
            }
            set
            {
                this.versaoField = value;
            }
        }

        /// <remarks/>
        public Sdt_processarpsinSDTRPSReg20 Reg20
        {
            get
            {
                return this.reg20Field;
            }
            set
            {
                this.reg20Field = value;
            }
        }

        /// <remarks/>
        public Sdt_processarpsinSDTRPSReg90 Reg90
        {
            get
            {
                return this.reg90Field;
            }
            set
            {
                this.reg90Field = value;
            }
        }
    }
}
