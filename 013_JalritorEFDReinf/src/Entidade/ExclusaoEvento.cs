/*
 * Describes the deletion of an earlier event: its type, receipt number and period, plus the
 * deleted event's name, id and code, the company code, and the returned results.
 */
using System.Xml.Serialization;

namespace Jalritor.EFDReinf.Entidade
{
    public class ExclusaoEvento : IEntidade
    {
        /// <summary>
        /// Backing fields for the three properties below, whose accessors only read and write them.
        /// </summary>
        private string tpEventoField;
        private string nrReciboEventoField;
        private string perApuracaoField;
        /// <summary>
        /// These are public fields, not properties, so reflection that looks only at properties
        /// does not find them.
        /// </summary>
        public string ID;
        public Retornos retEventos;
        public string EventoExcluido;
        public string IDEventoExcluido;
        public int CodEventoExcluido;

        public string tpEvento
        {
            get
            {
                return tpEventoField;
            }
            set
            {
                tpEventoField = value;
            }
        }

        public string nrReciboEvento {
            get
            {
                return this.nrReciboEventoField;
            }
            set
            {
                this.nrReciboEventoField = value;
            }
        }
        public string perApuracao {
            get
            {
                return this.perApuracaoField;
            }
            set
            {
                this.perApuracaoField = value;
            }
        }
        public int CodEmpresas { get; set; }
    }
}
