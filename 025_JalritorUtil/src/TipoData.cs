/*
 * Choice between issue date and due date, numbered 1 and 2.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoData
    {
        [Description("Data Emissão")]
        DataEmissao = 1,

        [Description("Data Vencimento")]
        DataVencimento = 2
    }
}
