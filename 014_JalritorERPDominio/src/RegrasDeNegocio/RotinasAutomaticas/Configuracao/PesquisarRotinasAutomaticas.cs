/*
 * Reads the automatic-routines configuration. Pesquisar returns the first row the table gives
 * back, or null when the table is empty, and never throws for a missing row.
 */
using System.Linq;

using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Configuracao
{
  #region
  public class PesquisarRotinasAutomaticas
  {
    private DataBaseEntities db;

    public PesquisarRotinasAutomaticas(DataBaseEntities db = null)
    {
      if (db == null)
        this.db = new DataBaseEntities();
      else
        this.db = db;
    }

    public TAB_RotinasAutomaticas Pesquisar()
    {
      return db.TAB_RotinasAutomaticas.FirstOrDefault();
    }
  }
  #endregion
}
