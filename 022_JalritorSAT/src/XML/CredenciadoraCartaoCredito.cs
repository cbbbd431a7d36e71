/*
 * Maps a CNPJ to a three-digit code. Every non-digit character is removed first, and the remaining
 * digits are looked up in a fixed table of 34 entries numbered 001 to 034. Any value not in the
 * table gets 999.
 */
using System.Text.RegularExpressions;

namespace Jalritor.SAT.XML
{
    internal class CredenciadoraCartaoCredito
    {
        /// <summary>
        /// A null argument makes Regex.Split throw ArgumentNullException before any lookup happens.
        /// </summary>
        public string PegarCodigo(string cnpj)
        {
            // Splitting on each non-digit and joining with no separator keeps only the digits;
            // empty pieces from adjacent separators add nothing. For example, "03.106.213/0001-90"
            // becomes "03106213000190" and returns "001".
            cnpj = string.Join("", Regex.Split(cnpj, @"[^\d]"));
            // The whole digit string must match exactly, so a value with a dropped leading zero or
            // extra digits falls through to 999.
            switch (cnpj)
            {
                case "03106213000190":
                    return "001";
                case "03106213000271":
                    return "002";
                case "60419645000195":
                    return "003";
                case "62421979000129":
                    return "004";
                case "58160789000128":
                    return "005";
                case "07679404000100":
                    return "006";
                case "17351180000159":
                    return "007";
                case "04627085000193":
                    return "008";
                case "01418852000166":
                    return "009";
                case "03766873000106":
                    return "010";
                case "03722919000187":
                    return "011";
                case "01027058000191":
                    return "012";
                case "03529067000106":
                    return "013";
                case "71225700000122":
                    return "014";
                case "03506307000157":
                    return "015";
                case "04432048000120":
                    return "016";
                case "07953674000150":
                    return "017";
                case "03322366000175":
                    return "018";
                case "03012230000169":
                    return "019";
                case "03966317000175":
                    return "020";
                case "00163051000134":
                    return "021";
                case "43180355000112":
                    return "022";
                case "00904951000195":
                    return "023";
                case "33098658000137":
                    return "024";
                case "01425787000104":
                    return "025";
                case "90055609000150":
                    return "026";
                case "03007699000100":
                    return "027";
                case "00122327000136":
                    return "028";
                case "69034668000156":
                    return "029";
                case "60114865000100":
                    return "030";
                case "51427102000471":
                    return "031";
                case "47866934000174":
                    return "032";
                case "00604122000197":
                    return "033";
                case "61071387000161":
                    return "034";
                default:
                    // An input with no digits at all becomes the empty string and also ends up
                    // here.
                    return "999";

            }

        }
    }
}
