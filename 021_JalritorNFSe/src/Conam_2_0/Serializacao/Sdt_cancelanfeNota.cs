/*
 * Holds the fields of one note-cancellation entry for XML serialization. Each field is a string
 * behind a plain get/set property with no checks, so the serializer writes exactly the text it is
 * given. The type is declared anonymous, so it has no XML type name of its own and can only appear
 * nested inside an enclosing element.
 */
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Conam_2_0.Serializacao
{
    /// <remarks/>
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class Sdt_cancelanfeNota
    {

        /// <summary>
        /// Property values pass through untouched; a null string is left out of the serialized XML,
        /// while an empty string is written as an empty element.
        /// </summary>
        private string serieNotaField;

        private string numeroNotaField;

        private string serieRPSField;

        private string numeroRpsField;

        /// <summary>
        /// Kept as text rather than a number, so the decimal separator and digit count are whatever
        /// the caller formatted, with no conversion on serialization.
        /// </summary>
        private string valorNotaField;

        private string motivoCancelamentoField;

        /// <summary>
        /// A string rather than a bool, so the serializer emits the caller's exact token instead of
        /// the XML true/false literals.
        /// </summary>
        private string podeCancelarGuiaField;

        /// <remarks/>
        public string SerieNota
        {
            get
            {
                return this.serieNotaField;
            }
            set
            {
                this.serieNotaField = value;
            }
        }

        /// <remarks/>
        public string NumeroNota
        {
            get
            {
                return this.numeroNotaField;
            }
            set
            {
                this.numeroNotaField = value;
            }
        }

        /// <remarks/>
        public string SerieRPS
        {
            get
            {
                return this.serieRPSField;
            }
            set
            {
                this.serieRPSField = value;
            }
        }

        /// <remarks/>
        public string NumeroRps
        {
            get
            {
                return this.numeroRpsField;
            }
            set
            {
                this.numeroRpsField = value;
            }
        }

        /// <remarks/>
        public string ValorNota
        {
            get
            {
                return this.valorNotaField;
            }
            set
            {
                this.valorNotaField = value;
            }
        }

        /// <remarks/>
        public string MotivoCancelamento
        {
            get
            {
                return this.motivoCancelamentoField;
            }
            set
            {
                this.motivoCancelamentoField = value;
            }
        }

        /// <remarks/>
        public string PodeCancelarGuia
        {
            get
            {
                return this.podeCancelarGuiaField;
            }
            set
            {
                this.podeCancelarGuiaField = value;
            }
        }
    }
}
