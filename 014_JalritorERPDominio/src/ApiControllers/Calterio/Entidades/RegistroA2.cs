/*
 * Holds one payment total per sale date and payment method. The numeric method and the note keys
 * are hidden from JSON, and only the derived text label and the fixed sale type are serialized
 * next to date, value and evidence count.
 */
using System;
using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    public class RegistroA2
    {
        [JsonIgnore]
        public int _FormaPagamento { get; set; }

        /// <summary>
        /// Maps the stored method number to its label, so 3 becomes "Cartão". Any value outside 1
        /// to 8, including the default 0, yields an empty string instead of failing.
        /// </summary>
        public string FormaPagamento
        {
            get
            {
                switch (_FormaPagamento)
                {
                    case 1:
                        return "Dinheiro";

                    case 2:
                        return "Cheque";

                    case 3:
                        return "Cartão";

                    case 4:
                        return "Boleto";

                    case 5:
                        return "A Prazo";

                    case 6:
                        return "Crédito/Adiantamento";

                    case 7:
                        return "Devolução";

                    case 8:
                        return "Vale Presente";

                    default:
                        return "";
                }
            }
        }

        public DateTime DataVenda { get; set; }

        public decimal Valor { get; set; }

        /// <summary>
        /// Does not come from stored data: it is always the id that EnumHelper returns for NFCe.
        /// </summary>
        public int TipoVenda
        {
            get
            {
                return (int)EnumHelper.RetornaIdDoEnumeradoInt(TipoDocumentoRegistroA2.NFCe, typeof(TipoDocumentoRegistroA2));
            }
        }

        public int QuantidadeRegistrosEvidencia { get; set; }

        [JsonIgnore]
        public string Modelo { get; set; }

        /// <summary>
        /// Keys back to the source rows are kept for lookups but left out of the JSON.
        /// </summary>
        [JsonIgnore]
        public int ChaveTAB_Notas { get; set; }

        [JsonIgnore]
        public int ChaveTAB_NotasFormasPagamento { get; set; }
    }
}
