/*
 * Reads document-numbering rows and hands out the next number. The two Pesquisar overloads act
 * differently on a miss: the search by type, company and year returns null, while the search by
 * key throws. ProximoNumero raises and reads the counter in one SQL UPDATE with OUTPUT, so the
 * increment and the read happen in a single statement instead of a read followed by a save.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.SqlClient;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos
{
  #region
  public class PesquisaNumeracaoDocumentos
  {
    private DataBaseEntities _db;

    public PesquisaNumeracaoDocumentos(DataBaseEntities db = null)
    {
      if (db != null)
        _db = db;
      else
        _db = new DataBaseEntities();
    }

    /// <summary>
    /// Returns null when no row matches, rather than throwing.
    /// </summary>
    public TAB_NumeracaoDocumentos Pesquisar(TipoNumeracaoDocumento tipoNumeracaoDocumento, int? codEmpresas, int? ano)
    {
      var tabNumeracaoDocumentos = _db.TAB_NumeracaoDocumentos.Where(x =>
        x.TipoDocumento == tipoNumeracaoDocumento && x.CodEmpresas == codEmpresas && x.Ano == ano).FirstOrDefault();

      return tabNumeracaoDocumentos;
    }

    public TAB_NumeracaoDocumentos Pesquisar(int cod)
    {
      var tabNumeracaoDocumentos = _db.TAB_NumeracaoDocumentos.Find(cod);
      if (tabNumeracaoDocumentos == null)
        throw new RegraDeNegocioException($"Numero Documento {cod} não encontrado!");

      return tabNumeracaoDocumentos;
    }

    /// <summary>
    /// Shortcut for a counter that has no company and no year.
    /// </summary>
    public int ProximoNumero(TipoNumeracaoDocumento tipoNumeracaoDocumento)
    {
      return ProximoNumero(tipoNumeracaoDocumento, null, null);
    }

    public int ProximoNumero(TipoNumeracaoDocumento tipoNumeracaoDocumento, int? codEmpresas, int? ano)
    {
      // ISNULL counts a null Numero as 0, so the first call returns 1; a row holding 41 becomes 42
      // and 42 is returned. The OR ... IS NULL clauses let a null parameter match only rows whose
      // column is null.
      string sqlQuery = @"
                UPDATE TAB_NumeracaoDocumentos 
                SET Numero = ISNULL(Numero, 0) + 1 
                OUTPUT INSERTED.Numero
                WHERE TipoDocumento = @tipoDocumento
                  AND (CodEmpresas = @codEmpresas OR (@codEmpresas IS NULL AND CodEmpresas IS NULL))
                  AND (Ano = @ano OR (@ano IS NULL AND Ano IS NULL))";

      // Null arguments are sent as DBNull so the IS NULL branches apply. If no row matches,
      // FirstOrDefault gives 0.
      int cod = _db.Database.SqlQuery<int>(sqlQuery,
                new SqlParameter("@tipoDocumento", tipoNumeracaoDocumento),
                new SqlParameter("@codEmpresas", codEmpresas ?? (object)System.DBNull.Value),
                new SqlParameter("@ano", ano ?? (object)System.DBNull.Value)
            ).FirstOrDefault();

      return cod;
    }
  }
  #endregion
}
