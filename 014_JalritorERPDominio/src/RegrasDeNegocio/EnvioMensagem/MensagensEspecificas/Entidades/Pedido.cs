/*
 * Holds an order's fields for message tags. Numero is an int and NumeroOrigem is text. Data and
 * ValorTotal always hold a value, while DataEntrega may be null.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public class Pedido : EntidadeMensagemEspecifica
  {
    public string Empresa { get; set; }
    public int Numero { get; set; }
    public string NumeroOrigem { get; set; }
    public string Cliente { get; set; }
    public string ConsumidorFinal { get; set; }
    public string NomeFantasiaCliente { get; set; }
    public DateTime Data { get; set; }
    public DateTime? DataEntrega { get; set; }
    public string Vendedor { get; set; }
    public decimal ValorTotal { get; set; }
  }
}
