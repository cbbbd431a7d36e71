/*
 * Holds one row of the collection remittance report, supplied inside FiltrosRemessaCobranca and
 * bound by RemessaCobranca under the data source name MV_RemessasCobranca.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobranca.Impressao.Remessa.ModelView
{
    public class MV_RemessaCobranca
    {
        public DateTime Data { get; set; }
        public string Numero { get; set; }
        public string NossoNumero { get; set; }
        public string Cliente { get; set; }
        public DateTime Emissao { get; set; }
        public DateTime Vencimento { get; set; }
        public decimal Valor { get; set; }
    }
}
