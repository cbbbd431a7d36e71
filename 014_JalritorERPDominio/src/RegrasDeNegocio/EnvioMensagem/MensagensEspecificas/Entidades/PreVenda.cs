/*
 * Holds a pre-sale's fields for message tags. It has the same fields as Pedido except the delivery
 * date. Numero is an int, NumeroOrigem is text, and Data is non-nullable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public class PreVenda : EntidadeMensagemEspecifica
  {
    public string Empresa { get; set; }
    public int Numero { get; set; }
    public string NumeroOrigem { get; set; }
    public string Cliente { get; set; }
    public string ConsumidorFinal { get; set; }
    public string NomeFantasiaCliente { get; set; }
    public DateTime Data { get; set; }
    public string Vendedor { get; set; }
    public decimal ValorTotal { get; set; }
  }
}
