/*
 * Creates or updates document-numbering rows and overwrites a row's current number. Gravar treats
 * a positive Cod as an edit of an existing row and anything else as a new one. It copies the
 * model's fields onto the entity, validates it, then marks it modified or adds it, and saves only
 * when asked. AtualizaNumeracaoDocumentos finds the row for a type, company and year and sends the
 * new number through Gravar with saving on, so the same validation covers both paths. The context
 * lives as long as the object and can be shared with other classes.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos
{
  #region
  public class GravaNumeracaoDocumentos
  {
    /// <summary>
    /// This is the context passed in, or a new one when none is given. Changes that Gravar leaves
    /// unsaved stay here until SaveChanges is called on it.
    /// </summary>
    private DataBaseEntities db;

    public GravaNumeracaoDocumentos(DataBaseEntities db = null)
    {
      if (db == null)
        this.db = new DataBaseEntities();
      else
        this.db = db;
    }

    public TAB_NumeracaoDocumentos Gravar(MV_NumeracaoDocumentos mvNumeracaoDocumentos, bool persisteEntidade)
    {
      try
      {
        #region Propriedades e variáveis

        TAB_NumeracaoDocumentos tabNumeracaoDocumentos = new TAB_NumeracaoDocumentos();
        TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Salvar;

        // A positive Cod means an edit, and the row must already exist or the update is refused.
        // Zero or a negative Cod creates a new entity.
        if (mvNumeracaoDocumentos.Cod > 0)
        {
          tabNumeracaoDocumentos = db.TAB_NumeracaoDocumentos.Find(mvNumeracaoDocumentos.Cod);
          if (tabNumeracaoDocumentos == null)
            throw new RegraDeNegocioException("Numeração Documento não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

          tipoDeValidacao = TipoDeValidacao.Editar;
        }
        #endregion

        #region Atualização das propriedades

        tabNumeracaoDocumentos.TipoDocumento = mvNumeracaoDocumentos.TipoDocumento;
        tabNumeracaoDocumentos.CodEmpresas = mvNumeracaoDocumentos.CodEmpresas;
        tabNumeracaoDocumentos.Ano = mvNumeracaoDocumentos.Ano;
        tabNumeracaoDocumentos.Numero = mvNumeracaoDocumentos.Numero;

        #endregion
        // Validation runs after the fields are copied and before the entity is attached, so a
        // rejected row never enters the context.
        tabNumeracaoDocumentos.Validar(tipoDeValidacao, db);

        if (tipoDeValidacao == TipoDeValidacao.Editar)
          db.Entry(tabNumeracaoDocumentos).State = System.Data.Entity.EntityState.Modified;
        else
          db.TAB_NumeracaoDocumentos.Add(tabNumeracaoDocumentos);

        // When this is false the caller must save the shared context. The returned entity is
        // already tracked.
        if (persisteEntidade)
          db.SaveChanges();

        return tabNumeracaoDocumentos;
      }
      catch (RegraDeNegocioException ex)
      {
        // Business-rule errors are thrown again as a new exception with the same message and the
        // original as inner. Other exception types pass through unchanged.
        throw new RegraDeNegocioException(ex.Message, ex);
      }
    }

    public void AtualizaNumeracaoDocumentos(MV_Filtros mvFiltros, int numero)
    {
      try
      {
        // Takes the first row that matches all three filters. When no row matches, the update is
        // refused.
        TAB_NumeracaoDocumentos tabNumeracaoDocumentos = db.TAB_NumeracaoDocumentos.Where(nd => nd.Ano.Equals(mvFiltros.Ano) && 
                                                                                           nd.CodEmpresas.Equals(mvFiltros.CodEmpresas) && 
                                                                                           nd.TipoDocumento.Equals(mvFiltros.TipoDocumento)).FirstOrDefault();
        if (tabNumeracaoDocumentos == null)
          throw new RegraDeNegocioException("Numeração Documento não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
        // Only Numero changes. The other fields are copied back from the found row, so Gravar
        // writes them unchanged, and the row's Cod makes Gravar look the row up again as an edit.
        MV_NumeracaoDocumentos mvNumeracaoDocumentos = new MV_NumeracaoDocumentos
        {
          Cod = tabNumeracaoDocumentos.Cod,
          TipoDocumento = tabNumeracaoDocumentos.TipoDocumento,
          CodEmpresas = tabNumeracaoDocumentos.CodEmpresas,
          Ano = tabNumeracaoDocumentos.Ano,
          Numero = numero
        };

        Gravar(mvNumeracaoDocumentos, true);
      }
      catch (RegraDeNegocioException ex)
      {
        throw new RegraDeNegocioException(ex.Message, ex);
      }
    }
  }
  #endregion
}
