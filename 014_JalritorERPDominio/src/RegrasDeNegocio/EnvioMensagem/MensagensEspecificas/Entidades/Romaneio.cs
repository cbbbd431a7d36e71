/*
 * Holds a Romaneio's fields for message tags. Its dates are non-nullable, so the tag builder
 * treats DateTime.MinValue as "no date". The weights are whole integers, and moisture and impurity
 * are decimal percentages.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Runtime.CompilerServices;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.MensagensEspecificas.Entidades
{
  public class Romaneio : EntidadeMensagemEspecifica
  {
    public string Tipo { get; set; }
    public string Empresa { get; set; }
    public string Cliente { get; set; }
    public string Produto { get; set; }
    public int Numero { get; set; }
    public int Safra { get; set; }
    public DateTime DataEntrada { get; set; }
    public DateTime DataSaida { get; set; }
    public string Placa { get; set; }
    public string PlacaAdicional1 { get; set; }
    public string PlacaAdicional2 { get; set; }
    public string PlacaAdicional3 { get; set; }
    public string NFP { get; set; }
    public decimal PercentualUmidade { get; set; }
    public decimal PercentualImpureza { get; set; }
    public int PesoUmidade { get; set; }
    public int PesoVazio { get; set; }
    public int PesoImpureza { get; set; }
    public int PesoCheio { get; set; }
    public int PesoBruto { get; set; }
    public int PesoLiquido { get; set; }
    /// <summary>
    /// Hides the inherited CodEmpresas with a property that reads and writes the base value. Code
    /// using the Romaneio type or the base type therefore sees the same company code, so the two
    /// can never drift apart.
    /// </summary>
    public new int CodEmpresas { get { return base.CodEmpresas; } set { base.CodEmpresas = value; } }
  }
}
