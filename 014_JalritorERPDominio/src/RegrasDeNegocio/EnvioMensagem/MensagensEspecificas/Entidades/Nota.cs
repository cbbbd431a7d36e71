/*
 * Holds an invoice's fields for message tags. Numero is a long, and of the amounts only
 * QuantidadeTotalItens may be null; ValorTotal and Emissao always carry a value.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public class Nota : EntidadeMensagemEspecifica
  {
    public long Numero { get; set; }
    public string Empresa { get; set; }
    public string Cliente { get; set; }
    public string Natureza { get; set; }
    public DateTime Emissao { get; set; }
    public decimal? QuantidadeTotalItens { get; set; }
    public decimal ValorTotal { get; set; }
    public string Placa { get; set; }
    public bool NaturezaEmiteNota { get; set; }
    public int TipoAmbienteNFe { get; set; }
    public string ChaveNFe { get; set; }
  }
}
