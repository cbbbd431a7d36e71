using System.ComponentModel;

namespace Jalritor.Util
{
    /// <summary>
    /// Descriptions differ in case from the member names. The two 80mm members carry a leading
    /// underscore because identifiers cannot start with a digit.
    /// </summary>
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
        _80mmtxt = 5
    }

    /// <summary>
    /// SeguePadraoRelatorio is 0, so an unset orientation keeps the report's own layout.
    /// </summary>
    public enum OrientacaoImpressao
    {
        [Description("SeguePadraoRelatorio")]
        SeguePadraoRelatorio = 0,
        [Description("Retrato")]
        Retrato = 1,
        [Description("Paisagem")]
        Paisagem = 2
    }
}
