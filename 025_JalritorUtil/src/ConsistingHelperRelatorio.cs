/*
 * Output formats and page orientations for printing reports. Upper- and mixed-case aliases share
 * the base members' values and Description text.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum ModoImpressao
    {
        [Description("PDF")]
        PDF = 0,
        [Description("Word")]
        WORD = 1,
        [Description("Excel")]
        EXCEL = 2,
        [Description("Image")]
        IMAGE = 3,
        [Description("80mm")]
        _80mm = 4,
        [Description("80mm TXT")]
        _80mmtxt = 5,

        // names the callers use
        [Description("Word")]
        Word = WORD,
        [Description("Excel")]
        Excel = EXCEL,
        [Description("Image")]
        IMAGEM = IMAGE,
        [Description("80mm")]
        Impressao80mm = _80mm,
        /// <summary>
        /// From TXT on, members get new numbers 6 to 17, after _80mmtxt at 5, so they are distinct
        /// formats and not aliases.
        /// </summary>
        TXT = 6,
        Csv = 7,
        Browser = 8,
        TIFF = 9,
        Web = 10,
        Download = 11,
        LocalReport = 12,
        Direta = 13,
        DefineProvider = 14,
        UtilizarConfiguracaoPadrao = 15,
        PaginaBranca = 16,
        Menu = 17
    }

    /// <summary>
    /// SeguePadraoRelatorio is 0, so a field that was never set means follow the report's own
    /// orientation.
    /// </summary>
    public enum OrientacaoImpressao
    {
        [Description("SeguePadraoRelatorio")]
        SeguePadraoRelatorio = 0,
        [Description("Retrato")]
        Retrato = 1,
        [Description("Paisagem")]
        Paisagem = 2,

        // names the callers use
        [Description("SeguePadraoRelatorio")]
        PadraoRelatorio = SeguePadraoRelatorio,
        [Description("SeguePadraoRelatorio")]
        PADRAO = SeguePadraoRelatorio,
        [Description("Retrato")]
        RETRATO = Retrato,
        [Description("Paisagem")]
        PAISAGEM = Paisagem
    }
}
