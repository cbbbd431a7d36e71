/*
 * Holds the settings for one remittance file together with the boletos it carries; Boletos starts
 * as an empty list and GravarArquivo defaults to true.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System.Collections.Generic;

namespace Jalritor.Boleto.Cobranca.Entidades
{
    public class MV_RemessaBoleto
    {
        public MV_RemessaBoleto()
        {
            this.Boletos = new List<MV_Boleto>();
        }
        public TipoArquivo TipoArquivo { get; set; }
        public Layout Layout { get; set; }

        public int SequenciaArquivo { get; set; }

        public int SequencialCobrancaFinnet { get; set; }

        public bool RemoverAcentosArquivo { get; set; }

        public bool GravarArquivo { get; set; } = true;


        public List<MV_Boleto> Boletos { get; set; }
    }
}
