/*
 * Holds a service order's fields for message tags. Unlike Pedido, Numero here is text, and
 * DataAbertura, DataPrevisao and ValorTotal are nullable, so any of them may be absent.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public class OrdemServico : EntidadeMensagemEspecifica
  {
    public string Empresa { get; set; }
    public string Numero { get; set; }
    public string NumeroControle { get; set; }
    public string Cliente { get; set; }
    public DateTime? DataAbertura { get; set; }
    public DateTime? DataPrevisao { get; set; }
    public string Vendedor { get; set; }
    public decimal? ValorTotal { get; set; }
    public string Veiculo { get; set; }
    public string Objeto { get; set; }
  }
}
