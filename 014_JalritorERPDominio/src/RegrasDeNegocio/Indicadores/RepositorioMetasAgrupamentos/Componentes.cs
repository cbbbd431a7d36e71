/*
 * Fills a ListView with the goal-repository groupings and prepares the value pickers in each row.
 * Both methods follow the same path: load the groupings through
 * ConsultarRepositorioMetasAgrupamentos.CarregarDados, bind them, then for each bound row find
 * four picker controls and hand them to the indicator Componentes helper, together with that row's
 * FonteDados and TipoAgrupamento. The two methods differ only in the control IDs they look up (the
 * second uses the "Filtro" variants) and in the last flag passed to the helper. Every helper is
 * built on the same context held in _db.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.RepositorioMetasAgrupamentos
{
    public class Componentes
    {
        /// <summary>
        /// Shared with every query and helper created by this class, so they all work on one
        /// context.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// With no context given, the instance creates and owns its own; passing one lets callers
        /// share entities and tracking.
        /// </summary>
        public Componentes(DataBaseEntities db = null)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Builds the editing variant of the rows and passes true for both trailing flags of
        /// MontaComboBoxValorAgrupamentoSequencia.
        /// </summary>
        public void MontaCamposAgrupamentosMetas(int codIndicadoresNewRepositorioMetas, System.Web.UI.WebControls.ListView listViewAgrupamentos)
        {
            ConsultarRepositorioMetasAgrupamentos consultarRepositorioMetasAgrupamentos = new ConsultarRepositorioMetasAgrupamentos(_db);
            List<MV_RepositorioMetasAgrupamentos> metasAgrupamentos = consultarRepositorioMetasAgrupamentos.CarregarDados(codIndicadoresNewRepositorioMetas);

            listViewAgrupamentos.DataSource = metasAgrupamentos;
            // DataBind must run before the loop, because ListView.Items only holds the rows that
            // binding creates.
            listViewAgrupamentos.DataBind();

            foreach (System.Web.UI.WebControls.ListViewDataItem item in listViewAgrupamentos.Items)
            {
                // The four controls are looked up by ID inside the row template. The IDs must
                // match the markup, or the cast receives null.
                System.Web.UI.WebControls.DropDownList drlAgrupamentoExterna = (System.Web.UI.WebControls.DropDownList)item.FindControl("drlAgrupamentoDropDownList");
                RadComboBox drlAgrupamentoWebServiceRadComboBox = (RadComboBox)item.FindControl("drlAgrupamentoRadComboBoxWebService");
                RadComboBox drlAgrupamentoRadComboBox = (RadComboBox)item.FindControl("drlAgrupamentoRadComboBox");
                RadComboBox drlAgrupamentoTreeViewRadComboBox = (RadComboBox)item.FindControl("drlCodProdutosGrupos");
                // A new helper is built for each row, all on the same _db context.
                RegrasDeNegocio.Indicadores.Componentes componentesIndicadores = new RegrasDeNegocio.Indicadores.Componentes(_db);
                // DataItemIndex maps the row back to its element in metasAgrupamentos, which is
                // valid only because that same list was just bound. The controls are passed by
                // ref, so the helper may replace them.
                componentesIndicadores.MontaComboBoxValorAgrupamentoSequencia(ref drlAgrupamentoWebServiceRadComboBox, ref drlAgrupamentoRadComboBox, ref drlAgrupamentoTreeViewRadComboBox,
                    ref drlAgrupamentoExterna, metasAgrupamentos[item.DataItemIndex].FonteDados, metasAgrupamentos[item.DataItemIndex].TipoAgrupamento, true, true);
            }
        }

        /// <summary>
        /// Filter variant: it uses the "Filtro" control IDs and passes false as the last flag,
        /// where MontaCamposAgrupamentosMetas passes true.
        /// </summary>
        public void MontaCamposAgrupamentosMetasValoresFiltros(int codIndicadoresNewRepositorioMetas, System.Web.UI.WebControls.ListView listViewAgrupamentos)
        {
            ConsultarRepositorioMetasAgrupamentos consultarRepositorioMetasAgrupamentos = new ConsultarRepositorioMetasAgrupamentos(_db);
            List<MV_RepositorioMetasAgrupamentos> metasAgrupamentos = consultarRepositorioMetasAgrupamentos.CarregarDados(codIndicadoresNewRepositorioMetas);

            listViewAgrupamentos.DataSource = metasAgrupamentos;
            listViewAgrupamentos.DataBind();

            foreach (System.Web.UI.WebControls.ListViewDataItem item in listViewAgrupamentos.Items)
            {
                System.Web.UI.WebControls.DropDownList drlAgrupamentoExterna = (System.Web.UI.WebControls.DropDownList)item.FindControl("drlAgrupamentoDropDownListFiltro");
                RadComboBox drlAgrupamentoWebServiceRadComboBox = (RadComboBox)item.FindControl("drlAgrupamentoRadComboBoxWebServiceFiltro");
                RadComboBox drlAgrupamentoRadComboBox = (RadComboBox)item.FindControl("drlAgrupamentoRadComboBoxFiltro");
                RadComboBox drlAgrupamentoTreeViewRadComboBox = (RadComboBox)item.FindControl("drlAgrupamentoRadComboBoxTreeViewFiltro");
                RegrasDeNegocio.Indicadores.Componentes componentesIndicadores = new RegrasDeNegocio.Indicadores.Componentes(_db);
                componentesIndicadores.MontaComboBoxValorAgrupamentoSequencia(ref drlAgrupamentoWebServiceRadComboBox, ref drlAgrupamentoRadComboBox, ref drlAgrupamentoTreeViewRadComboBox,
                    ref drlAgrupamentoExterna, metasAgrupamentos[item.DataItemIndex].FonteDados, metasAgrupamentos[item.DataItemIndex].TipoAgrupamento, true, false);
            }
        }
    }
}
