using System.ComponentModel;

namespace Jalritor.NFS_e.IssDSF_1_0
{
    /// <summary>
    /// Cancellation reasons offered for the DSF layout, whose cancellation request carries the
    /// reason as text (MotivoCancelamento) instead of an ABRASF code: the description is sent.
    /// </summary>
    public enum MotivoCancelamento
    {
        [Description("Erro na emissão")]
        ErroEmissao = 1,
        [Description("Serviço não prestado")]
        ServicoNaoPrestado = 2,
        [Description("Duplicidade da nota")]
        DuplicidadeNota = 3,
        [Description("Outros")]
        Outros = 9
    }
}
