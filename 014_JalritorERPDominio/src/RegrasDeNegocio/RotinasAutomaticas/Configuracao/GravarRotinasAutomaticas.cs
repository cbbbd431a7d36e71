/*
 * Saves the automatic-routines configuration row. When Edit is set it loads the existing row by
 * Cod and fails if the row is missing; otherwise it starts a new entity and ignores Cod. The API
 * token code and URL are copied, the entity is validated for the matching kind, then marked
 * modified or added, and saved only when persisteEntidade is true. Business-rule exceptions are
 * thrown again, wrapped, with the same message.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Configuracao.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Configuracao
{
  #region
  public class GravarRotinasAutomaticas
  {
    private DataBaseEntities db;

    public GravarRotinasAutomaticas(DataBaseEntities db = null)
    {
      if (db == null)
        this.db = new DataBaseEntities();
      else
        this.db = db;
    }

    public TAB_RotinasAutomaticas Gravar(MV_RotinasAutomaticas rotinasAutomaticas, bool persisteEntidade)
    {
      try
      {
        #region Propriedades e variáveis

        TAB_RotinasAutomaticas tabRotinasAutomaticas = new TAB_RotinasAutomaticas();
        TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Salvar;

        if (rotinasAutomaticas.Edit)
        {
          tabRotinasAutomaticas = db.TAB_RotinasAutomaticas.Find(rotinasAutomaticas.Cod);
          if (tabRotinasAutomaticas == null)
            throw new RegraDeNegocioException("Configuração de rotinas automáticas não foi encontrada, não foi possível realizar a atualização.");

          tipoDeValidacao = TipoDeValidacao.Editar;
        }

        #endregion

        #region Atualização das propriedades

        tabRotinasAutomaticas.CodTokenAPI = rotinasAutomaticas.CodTokenAPI;
        tabRotinasAutomaticas.UrlComunicacao = rotinasAutomaticas.UrlComunicacao;

        #endregion

        // Validation comes before attaching, so a failed check leaves the context unchanged.
        tabRotinasAutomaticas.Validar(tipoDeValidacao, db);

        if (rotinasAutomaticas.Edit)
          db.Entry(tabRotinasAutomaticas).State = System.Data.Entity.EntityState.Modified;
        else
          db.TAB_RotinasAutomaticas.Add(tabRotinasAutomaticas);

        // When this is false the entity stays pending in the shared context until the caller saves
        // it.
        if (persisteEntidade)
          db.SaveChanges();

        return tabRotinasAutomaticas;

      }
      catch (RegraDeNegocioException ex)
      {
        throw new RegraDeNegocioException(ex.Message, ex);
      }
    }
  }
  #endregion
}
