/*
 * Holds a visit's fields for message tags. The scheduled date is required, while DataVisita is
 * nullable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public class Visita : EntidadeMensagemEspecifica
  {
    public string Cliente { get; set; }
    public DateTime DataAgendamento { get; set; }
    public DateTime? DataVisita { get; set; }
    public string Funcionario { get; set; }
    public string Objetivo { get; set; }
  }
}
