/*
 * Saves a custom filter or parameter definition from its MV_FiltrosParametros view model into
 * TAB_FiltrosParametrosPersonalizados. Gravar either loads the existing row for an edit or builds
 * a new one with its custom items. It then assigns the owner and the editable fields, validates,
 * and marks the entity modified or adds it. The database is written only when the caller asks, so
 * the entity can be saved later together with other changes on the same context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens;
using Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{
    public class GravarFiltrosParametros
    {
        /// <summary>
        /// Context shared with the item writer and used for Find, validation and saving. A context
        /// passed in by the caller lets several saves go through one SaveChanges.
        /// </summary>
        private DataBaseEntities _db;
        public GravarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        
        /// <summary>
        /// Returns the tracked entity whether or not it was saved. Edit decides both the validation
        /// mode and whether the row is looked up by Cod or newly created.
        /// </summary>
        public TAB_FiltrosParametrosPersonalizados Gravar(MV_FiltrosParametros mvFiltrosParametros, bool persisteEntidade)
        {
            TAB_FiltrosParametrosPersonalizados filtrosParametros = new TAB_FiltrosParametrosPersonalizados();
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Inclusao;

            if (mvFiltrosParametros.Edit)
            {
                tipoValidacao = TipoDeValidacao.Alteracao;
                // The new entity created above is replaced by the tracked row. A missing Cod
                // raises a business-rule error whose text says filter or parameter according to
                // TipoRegistro.
                filtrosParametros = _db.TAB_FiltrosParametrosPersonalizados.Find(mvFiltrosParametros.Cod);

                if (filtrosParametros == null)
                { 
                    throw (new RegraDeNegocioException((mvFiltrosParametros.TipoRegistro == TipoRegistroFiltrosParametros.Filtro ? "Filtro" : "Parâmetro") + " não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente."));
                }
            }
            else
            {
                // Items are created only on insert and only for a Personalizado component; on edit
                // the stored item collection is not touched. Each item is built by
                // GravarFiltrosParametrosItens on this same context and attached to the new row's
                // collection.
                if (mvFiltrosParametros.TipoComponente.GetValueOrDefault() == TipoComponenteFiltrosParametros.Personalizado && mvFiltrosParametros.FiltrosParametrosItens.Count > 0)
                { 
                    foreach(MV_FiltrosParametrosItens item in mvFiltrosParametros.FiltrosParametrosItens)
                    {
                        TAB_FiltrosParametrosPersonalizadosItens filtrosParametrosItem = new GravarFiltrosParametrosItens(_db).Gravar(item, false);
                        filtrosParametros.TAB_FiltrosParametrosPersonalizadosItens.Add(filtrosParametrosItem);
                    }
                }
            }

            // Only one owner code is written, in priority order. A report version above zero wins,
            // then a dashboard indicator, and with neither the row is tied to the session user.
            // For example, version 0 and indicator 7 set CodIndicadoresNewDashboards to 7.
            if (ConversorHelper.Int(mvFiltrosParametros.CodGeradorRelatoriosVersoes) > 0)
                filtrosParametros.CodGeradorRelatoriosVersoes = mvFiltrosParametros.CodGeradorRelatoriosVersoes;
            else if (ConversorHelper.Int(mvFiltrosParametros.CodIndicadoresNewDashboards) > 0)
                filtrosParametros.CodIndicadoresNewDashboards = mvFiltrosParametros.CodIndicadoresNewDashboards;
            else
                filtrosParametros.CodUsuarios = _db.SessionUser.Cod;


            
            filtrosParametros.TipoRegistro = mvFiltrosParametros.TipoRegistro;
            filtrosParametros.TipoParametro = mvFiltrosParametros.TipoParametro;
            filtrosParametros.Descricao = mvFiltrosParametros.Descricao;
            filtrosParametros.Ordem = mvFiltrosParametros.Ordem;
            filtrosParametros.Obrigatorio = mvFiltrosParametros.Obrigatorio;
            filtrosParametros.Opcional = mvFiltrosParametros.Opcional;
            filtrosParametros.Nome = mvFiltrosParametros.Nome;
            filtrosParametros.Componente = mvFiltrosParametros.Componente;
            filtrosParametros.Operacao = mvFiltrosParametros.Operacao;
            filtrosParametros.TipoCampo = mvFiltrosParametros.TipoCampo;
            filtrosParametros.TipoComponente = mvFiltrosParametros.TipoComponente;
            filtrosParametros.Origem = mvFiltrosParametros.Origem;
            filtrosParametros.PermiteMultiplaSelecaoItens = mvFiltrosParametros.PermiteMultiplaSelecaoItens;
            filtrosParametros.ConsultaSQLComponentePersonalizado = mvFiltrosParametros.ConsultaSQLComponentePersonalizado;
            filtrosParametros.SolicitarParametroEmTela = mvFiltrosParametros.SolicitarParametroEmTela;
            filtrosParametros.ConsultaSQLParametro = mvFiltrosParametros.ConsultaSQLParametro;
            filtrosParametros.CarregarInscricoesCliente = mvFiltrosParametros.CarregarInscricoesCliente;
            filtrosParametros.CarregarGrupoEconomicoCliente = mvFiltrosParametros.CarregarGrupoEconomicoCliente;

            // Validation runs after every field is copied, so it sees the final values, and before
            // the entity is added or marked modified.
            filtrosParametros.Validar(tipoValidacao, _db);

            if (mvFiltrosParametros.Edit)
                _db.Entry(filtrosParametros).State = EntityState.Modified;
            else
                _db.TAB_FiltrosParametrosPersonalizados.Add(filtrosParametros);
            
            // With persisteEntidade false nothing is written here, and the caller must call
            // SaveChanges on the shared context.
            if (persisteEntidade)
                _db.SaveChanges();

            return filtrosParametros;
        }

    }
}
