/*
 * Carries a numbering row's key, type, company, year and current number between callers and
 * GravaNumeracaoDocumentos; company and year may be null.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos.Entidades
{
  #region
  public class MV_NumeracaoDocumentos
  {
    public int Cod { get; set; }
    public TipoNumeracaoDocumento TipoDocumento { get; set; }
    public int? CodEmpresas { get; set; }
    public int? Ano { get; set; }
    public int Numero { get; set; }
    public String DescricaoEmpresa { get; set; }
    /// <summary>
    /// Has no setter and is worked out again from TipoDocumento through EnumHelper on every read,
    /// so it always matches the current type.
    /// </summary>
    public String DescricaoTipoDocumento {
      get { return EnumHelper.RetornaDescricaoDoEnumerado(TipoDocumento, true); } 
    }

    public MV_NumeracaoDocumentos()
    {
    }
  }
  #endregion
}
