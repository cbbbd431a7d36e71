/*
 * Translates a print-mode string into a ModoImpressao value and defaults to browser output.
 */
using System;
using System.Net.Http;

namespace Jalritor.Util.UI
{
    public static class ImpressaoHelper
    {
        public static ModoImpressao RetornaModoImpressao(string modoImpressao)
        {
            ModoImpressao modo;
            // Matching ignores case, so "80mm" becomes "80MM" and yields Impressao80mm. Any
            // unknown text falls to Browser, while a null argument throws before the switch.
            switch (modoImpressao.ToUpper())
            {
                case "WORD":
                    modo = ModoImpressao.Word;
                    break;
                case "EXCEL":
                    modo = ModoImpressao.Excel;
                    break;
                case "80MM":
                    modo = ModoImpressao.Impressao80mm;
                    break;
                case "CSV":
                    modo = ModoImpressao.Csv;
                    break;

                default:
                    modo = ModoImpressao.Browser;
                    break;

            }
            return modo;
        }

    }
}
