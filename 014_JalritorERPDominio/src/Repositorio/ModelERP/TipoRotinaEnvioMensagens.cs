/*
 * Automatic message routines: greetings to customers with birthdays, and messages to customers
 * with sales or without them.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoRotinaEnvioMensagens
    {
        [Description("Mensagem para Aniversariantes")]
        MensagemAniversariantes = 1,
        [Description("Mensagem para Clientes sem Vendas")]
        MensagemClientesSemVendas = 2,
        [Description("Mensagem para Clientes com Vendas")]
        MensagemClientesComVendas = 3
    }
}
