/*
 * Labels each mobile synchronisation log entry as receiving, sending or updating, numbered 1 to 3.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum MobileSincronizacaoLogOperacao
    {
        [Description("Recebimento")]
        Recebimento = 1,

        [Description("Envio")]
        Envio = 2,

        [Description("Atualização")]
        Atualizacao = 3
    }
}
