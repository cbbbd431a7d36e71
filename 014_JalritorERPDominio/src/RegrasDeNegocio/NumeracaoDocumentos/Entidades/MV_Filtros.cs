/*
 * Filter values that pick one numbering row by document type, company and year, as
 * AtualizaNumeracaoDocumentos uses them.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos.Entidades
{
  #region
  public class MV_Filtros
  {
    public TipoNumeracaoDocumento TipoDocumento { get; set; }
    public int CodEmpresas { get; set; }
    public int Ano { get; set; }

    public MV_Filtros()
    {
    }
  }
  #endregion
}
