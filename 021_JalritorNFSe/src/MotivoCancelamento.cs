using System.ComponentModel;

namespace Jalritor.NFS_e
{
    /// <summary>
    /// Cancellation reasons of the ABRASF layout (CodigoCancelamento), offered to the user when a
    /// city's provider has no list of its own.
    /// </summary>
    public enum MotivoCancelamento
    {
        [Description("Erro na emissão")]
        ErroEmissao = 1,
        [Description("Serviço não prestado")]
        ServicoNaoPrestado = 2,
        [Description("Erro de assinatura")]
        ErroAssinatura = 3,
        [Description("Duplicidade da nota")]
        DuplicidadeNota = 4,
        [Description("Erro de processamento")]
        ErroProcessamento = 5
    }
}
