/*
 * Which date a statement entry uses: the posting date or the accounting date.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoDataLancamentoExtrato
    {
        [Description("Data do Lançamento")]
        DataLancamento = 1,

        [Description("Data Contábil")]
        DataContabil = 2
    }
}
