/*
 * Carries a unit of measure's integration data: an integer integration type, a text integration
 * code and a description, all settable through public properties.
 */
using System;

using Jalritor.Util.AppPortal.Agrotoxico.Entidades;
using Jalritor.Util.AppPortal;

using System.Xml.Serialization;

namespace Jalritor.Util.AppPortal.Agrotoxico.Entidades
{
  public class UnidadeMedidaIntegracao
  {
    public Int32 TipoIntegracao { get; set; }
    /// <summary>
    /// Kept as text rather than a number, unlike TipoIntegracao, so the code is stored exactly as
    /// assigned.
    /// </summary>
    public String CodigoIntegracao { get; set; }
    public String Descricao { get; set; }
    #region Construtores
    //-----------------------------------------------------------------------------------------
    public UnidadeMedidaIntegracao() { }
    #endregion Construtores
  }
}
