/*
 * Loads one scheduled e-mail configuration by key. It never returns null: for an unknown key it
 * throws a business-rule exception that asks the user to search again.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail
{
  #region
  public class PesquisarRotinasAutomaticasEnvioEmail
  {
    private DataBaseEntities _db;

    public PesquisarRotinasAutomaticasEnvioEmail(DataBaseEntities db = null)
    {
      if (db != null)
        _db = db;
      else
        _db = new DataBaseEntities();
    }

    public TAB_RotinasAutomaticasEnvioEmail Pesquisar(int codConfiguracao)
    {
      // Find looks the key up through the context, and a miss leads straight to the exception
      // below.
      TAB_RotinasAutomaticasEnvioEmail tabRotinasAutomaticasEnvioEmail = _db.TAB_RotinasAutomaticasEnvioEmail.Find(codConfiguracao);
      if (tabRotinasAutomaticasEnvioEmail == null)
        throw new RegraDeNegocioException("Configuração de envio de e-mail não encontrada, realize a pesquisa novamente.");

      return tabRotinasAutomaticasEnvioEmail;
    }
  }
  #endregion
}
