using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades
{
    public enum SituacaoAssinatura
    {
        [Description("Pendentes de Assinatura")]
        PendentesAssinatura = 1,
        [Description("Canhoto não Ass.")]
        CanhotoNaoAssinado = 2,
        [Description("Duplicata não Ass.")]
        DuplicataNaoAssinada = 3,
        [Description("Receituário não Ass.")]
        ReceituarioNaoAssinado = 4,
        [Description("Todos")]
        Todos = 5
    }
}
