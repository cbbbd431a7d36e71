/*
 * Saves an approval group from its view model. When Cod is positive it loads the existing group
 * and validates it as a change; otherwise it creates a new group. For a new group, the view
 * model's FaixasValores list is replaced with the value ranges pending for the current user. The
 * description, product group, cost centre and ranges are then copied onto the entity. The entity
 * is validated and either marked modified or added to the context, and it is only written to the
 * database when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes
{
	public class GravarGruposAprovacoes
    {
        DataBaseEntities _db;
        /// <summary>
        /// Passing a context lets this save share the caller's unit of work; without one, a private
        /// context is created.
        /// </summary>
        public GravarGruposAprovacoes(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }
		public TAB_GruposAprovacoes Gravar(MV_GruposAprovacoes mvGruposAprovacoes, bool persisteEntidade = false)
		{
			try
			{
				TAB_GruposAprovacoes tabGruposAprovacoes;
				TipoDeValidacao tipoValidacao = TipoDeValidacao.Novo;
				if (mvGruposAprovacoes.Cod > 0)
				{
					tabGruposAprovacoes = new PesquisarGruposAprovacoes(_db).Pesquisar(mvGruposAprovacoes.Cod);
					tipoValidacao = TipoDeValidacao.Alterar;
				}
				else
				{
					tabGruposAprovacoes = new TAB_GruposAprovacoes();
                    mvGruposAprovacoes.FaixasValores = new FaixasValores.PesquisarFaixasValores(_db).RetornaFaixasValoresPendentesUsuario();
				}

				tabGruposAprovacoes.Descricao = mvGruposAprovacoes.Descricao;
				tabGruposAprovacoes.CodProdutosGrupos = mvGruposAprovacoes.CodProdutosGrupos;
				tabGruposAprovacoes.CodCentrosCusto = mvGruposAprovacoes.CodCentrosCusto;
				foreach (TAB_GruposAprovacoesFaixasValores faixaValor in mvGruposAprovacoes.FaixasValores)
				{
                    // Clearing CodUsuarios takes the range out of the user's pending state and
                    // ties it to this group. For a new group, Cod still holds its default here, so
                    // the link comes from adding the range to the group's collection.
                    faixaValor.CodUsuarios = null;
                    faixaValor.CodGruposAprovacoes = tabGruposAprovacoes.Cod;
                    tabGruposAprovacoes.TAB_GruposAprovacoesFaixasValores.Add(faixaValor);
				}

				// Validation runs before the entity is attached or added, so a rule failure on a
				// new group leaves the context without it.
				tabGruposAprovacoes.Validar(tipoValidacao, _db);

				if (tipoValidacao == TipoDeValidacao.Alterar)
					_db.Entry(tabGruposAprovacoes).State = EntityState.Modified;
				else
					_db.TAB_GruposAprovacoes.Add(tabGruposAprovacoes);

				if (persisteEntidade)
					_db.SaveChanges();

				return tabGruposAprovacoes;
			}
			catch (RegraDeNegocioException ex)
			{
                // Business rule errors are rethrown with the same message. Any other exception
                // passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
    }
}
