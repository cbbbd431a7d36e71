/*
 * Saves a filter or parameter by turning MV_FiltrosParametros into a
 * TAB_GeradorRelatoriosFiltrosParametros row, either inserting a new row or updating an existing
 * one. When editing, it loads the row by Cod and throws a business exception if the row no longer
 * exists. When inserting a Personalizado component, it first builds the item rows through
 * GravarFiltrosParametrosItens, using the same context, and attaches them to the new row. It then
 * sets the owner, copies the fields, validates, and registers the row with the context. It saves
 * only when asked, so callers can group several writes into one SaveChanges.
 */
using Evvavex.Util;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.Entidades;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.Util;

    public class GravarFiltrosParametros
    {
        /// <summary>
        /// Shared with GravarFiltrosParametrosItens so that the parent row and its item rows are
        /// tracked and saved together.
        /// </summary>
        private DataBaseEntities _db;
        public GravarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }
        public TAB_GeradorRelatoriosFiltrosParametros Gravar(MV_FiltrosParametros mvFiltrosParametros, bool persisteEntidade)
        {
            TAB_GeradorRelatoriosFiltrosParametros geradorRelatoriosFiltrosParametros = new TAB_GeradorRelatoriosFiltrosParametros();
            // The validation mode follows Edit, and the same flag later chooses between marking
            // the row Modified and calling Add.
            var tipoValidacao = TipoDeValidacao.Inserir;
            if (mvFiltrosParametros.Edit)
            {
                tipoValidacao = TipoDeValidacao.Alterar;
                // Find returns an entity already tracked by the context, so the field assignments
                // below change it in place.
                geradorRelatoriosFiltrosParametros = this._db.TAB_GeradorRelatoriosFiltrosParametros.Find(mvFiltrosParametros.Cod);
                if (geradorRelatoriosFiltrosParametros == null)
                    throw new RegraDeNegocioException((mvFiltrosParametros.TipoRegistro == GeradorRelatoriosTipoRegistro.Filtro    ? "Filtro" : "Parâmetro") +
                                                      " não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
            }
            else
            {
                //Componentes personalizados aceitam vários itens, gravados junto com o filtro/parâmetro.
                if(mvFiltrosParametros.TipoComponente == GeradorRelatoriosTipoComponente.Personalizado &&
                   mvFiltrosParametros.FiltrosParametrosItens.Count > 0)
                {
                    foreach(var componentesPersonalizados in mvFiltrosParametros.FiltrosParametrosItens)
                    {
                        // Passing false stops each item from being saved on its own; the items are
                        // written by the same SaveChanges that writes the parent.
                        TAB_GeradorRelatoriosFiltrosParametrosItens itensGravar = new GravarFiltrosParametrosItens(this._db).Gravar(componentesPersonalizados, false);
                        geradorRelatoriosFiltrosParametros.TAB_GeradorRelatoriosFiltrosParametrosItens.Add(itensGravar);
                    }
                }
            }

            // A configuration code greater than zero binds the row to that configuration;
            // otherwise the row is left pending and owned by the session user.
            if (ConversorHelper.Int(mvFiltrosParametros.CodGeradorRelatorios) > 0)
                geradorRelatoriosFiltrosParametros.CodGeradorRelatorios = mvFiltrosParametros.CodGeradorRelatorios;
            else
                geradorRelatoriosFiltrosParametros.CodUsuarios = this._db.SessionUser.Cod;
       
            geradorRelatoriosFiltrosParametros.TipoRegistro =  mvFiltrosParametros.TipoRegistro;
            geradorRelatoriosFiltrosParametros.TipoParametro = mvFiltrosParametros.TipoParametro;
            geradorRelatoriosFiltrosParametros.Descricao = mvFiltrosParametros.Descricao;
            geradorRelatoriosFiltrosParametros.Ordem = mvFiltrosParametros.Ordem;
            geradorRelatoriosFiltrosParametros.Opcional = mvFiltrosParametros.Opcional;
            geradorRelatoriosFiltrosParametros.Nome = mvFiltrosParametros.Nome;
            geradorRelatoriosFiltrosParametros.Componente = mvFiltrosParametros.Componente;
            geradorRelatoriosFiltrosParametros.Operacao = mvFiltrosParametros.Operacao;
            geradorRelatoriosFiltrosParametros.TipoCampo = mvFiltrosParametros.TipoCampo;
            geradorRelatoriosFiltrosParametros.TipoComponente = mvFiltrosParametros.TipoComponente;
            geradorRelatoriosFiltrosParametros.PermiteMultiplaSelecaoItens = mvFiltrosParametros.PermiteMultiplaSelecaoItens;
            geradorRelatoriosFiltrosParametros.ConsultaSQLComponentePersonalizado = mvFiltrosParametros.ConsultaSQLComponentePersonalizado;
            // Validation runs after every field is copied and before Add, so a new row that fails
            // validation is never added to the context.
            geradorRelatoriosFiltrosParametros.Validar(tipoValidacao, this._db);
            // Setting the state to Modified makes Entity Framework update every column of the row,
            // not just the ones that changed.
            if (mvFiltrosParametros.Edit)
                this._db.Entry(geradorRelatoriosFiltrosParametros).State = System.Data.Entity.EntityState.Modified;
            else
                this._db.TAB_GeradorRelatoriosFiltrosParametros.Add(geradorRelatoriosFiltrosParametros);

            // With false, the row stays only in the context until the caller's own SaveChanges.
            if (persisteEntidade)
                this._db.SaveChanges();

            return geradorRelatoriosFiltrosParametros;
        }
    }
}
