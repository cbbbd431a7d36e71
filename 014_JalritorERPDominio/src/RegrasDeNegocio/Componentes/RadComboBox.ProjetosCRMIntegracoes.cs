/*
 * Fills Telerik combo boxes with choices for CRM projects, sprint configurations, CPR contract
 * forms, DevOps epics, features and areas, and seed categories and products. The database-backed
 * methods build a query on the shared db member, narrow it with optional filters, and pass the
 * list to RadComboBoxHelper with value and text selectors. The integration-backed methods create a
 * new integration object from db on each call and bind its list using the value and text property
 * names given as strings. The content library combo is filled by the helper from a web service
 * method instead of a list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Telerik.Web.UI;
using Jalritor.Util.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAzureDevops.WorkItems;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.AzureDevops.AreaPath.Entidades;
using Jalritor.Integracoes.AzureDevops.WorkItem.Entidades;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Sementes;
using Jalritor.Integracoes.Agrotoxicos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public partial class RadComboBox
    {

        /// <summary>
        /// Monta o comboBox de projeto, apenas projetos ativos e com a atividades selecionadas.
        /// </summary>
        /// <param name="codAtividades">se diferente de zero, apenas projetos com tal código de atividade serão listados</param>
        /// <param name="codContas">se diferente de zero, apenas projetos com tal código de conta(cliente) serão listados</param>
        public void MontaComboBoxProjetosCRM(Telerik.Web.UI.RadComboBox radComboBox, bool primeiraLinhaBranco = false, bool somenteProjetosAtivos = true, int codAtividades = 0, int codContas = 0)
        {
            // The inner join supplies the status's Finalizado flag for the active filter, so a
            // project whose status code has no matching status row is left out of the combo.
            var list = from pro in db.crm_TAB_Projetos
                       join prost in db.crm_TAB_ProjetosStatus
                       on pro.CodProjetosStatus equals prost.Cod
                       select new
                       {
                           pro.Cod,
                           pro.Descricao,
                           pro.CodClientes,
                           prost.Finalizado
                       };
            // Each Where below is added to the query before ToList, so all the chosen filters are
            // applied together when the list is built.
            if (somenteProjetosAtivos)
                list = list.Where(pro => pro.Finalizado == false);

            // Zero or a negative code skips this filter, so all projects stay in.
            if (codAtividades > 0)
            {
                // Projects linked to the chosen activity; for example, if activity 5 points to
                // project 12, only project 12 is kept, and an activity with a null project matches
                // none.
                var CodProjetosAtividades = db.crm_TAB_Atividades.Where(a => a.Cod == codAtividades).Select(a => a.CodProjetos);
                // The cast to int? lets the project code be compared with the activity's project
                // code, which is nullable.
                list = list.Where(pro => CodProjetosAtividades.Contains((int?)pro.Cod));
            }
            if (codContas > 0)
            {
                list = list.Where(pro => pro.CodClientes == codContas);
            }
            // The query runs here; each item uses Cod as its value and Descricao as its text.
            RadComboBoxHelper<crm_TAB_SLATags>.MontaComboBox(radComboBox, list.ToList<object>(), x => x.Cod, y => y.Descricao, primeiraLinhaBranco, false);
        }

        public void MontaComboBoxBibliotecaConteudoCRM(Telerik.Web.UI.RadComboBox comboBox)
        {
            // The web method name and the service path are plain strings, so a rename on the
            // service side shows up only when the combo loads.
            RadComboBoxHelper.MontaComboBoxWebService(comboBox, "RetornaBibliotecaConteudoCRM", "~/WS_RetornaDados.asmx", "");
        }

        public void MontaComboBoxConfiguracoesSprint(Telerik.Web.UI.RadComboBox radCombox, bool branco = false)
        {
            // The newest sprint comes first, and sprints with the same start date are ordered by
            // the later end date.
            var dados = from a in db.crm_TAB_ConfiguracoesSprint.OrderByDescending(sprint => sprint.DataInicio).ThenByDescending(sprint => sprint.DataFim)
                        select new { a.Cod, a.Descricao };
            RadComboBoxHelper<crm_TAB_ConfiguracoesSprint>.MontaComboBox(radCombox, dados.ToList<object>(), x => x.Cod, y => y.Descricao, branco, false);
        }


        public void MontaComboBoxIntegracaoAzureDevops_Epics(Telerik.Web.UI.RadComboBox radCombox)
        {
            IntegrarWorkItem workItem = new IntegrarWorkItem(db);
            List<Epic> epics = workItem.RetornaEpics();

            // "Codigo" and "Descricao" are property names in strings, so the compiler doesn't
            // check them against Epic.
            Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox<Epic>(radCombox, epics, true, "Codigo", "Descricao");

        }

        public void MontaComboBoxIntegracaoAzureDevops_Feature(Telerik.Web.UI.RadComboBox radCombox, int codEpic)
        {
            IntegrarWorkItem workItem = new IntegrarWorkItem(db);
            // Only features under the given epic code are returned, so this combo is refilled
            // whenever the chosen epic changes.
            List<Jalritor.Integracoes.AzureDevops.WorkItem.Entidades.Feature> features = workItem.RetornaFeature(codEpic);

            Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox<Jalritor.Integracoes.AzureDevops.WorkItem.Entidades.Feature>(radCombox, features, true, "Codigo", "Descricao");

        }
        public void MontaComboBoxIntegracaoAzureDevops_Area(Telerik.Web.UI.RadComboBox radCombox)
        {
            IntegrarAreaPath workItem = new IntegrarAreaPath(db);
            List<AreaPath> Areas = workItem.RetornaAreas();
            // Area paths use Valor as their value, not a code.
            Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox<AreaPath>(radCombox, Areas, true, "Valor", "Descricao");
        }

        /// <summary>
        /// Monta um combobox com a tabela: TAB_ContratosGraosCPRFormas
        /// </summary>
        public void MontaComboBoxContratosGraosCPRFormas(Telerik.Web.UI.RadComboBox ComboBox, int tipo, bool branco = false, bool checkbox = false)
        {
            // Only forms whose Tipo equals tipo; an unmatched tipo leaves the combo with no items.
            List<TAB_ContratosGraosCPRFormas> listaContrato = db.TAB_ContratosGraosCPRFormas.Where(c => c.Tipo == tipo).ToList();
            Jalritor.Util.UI.RadComboBoxHelper<TAB_ContratosGraosCPRFormas>.MontaComboBox(ComboBox, listaContrato, x => x.Cod, y => y.Descricao, branco, checkbox);
        }

        /// <summary>
        /// Monta o combo de categoria de sementes, puxarndo da integração com o IEA
        /// </summary>
        public void MontaComboBoxIntegracoesEstaduaisCategoriaSementes(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao)
        {
            IntegrarSementes sementes = new IntegrarSementes(db, tipoIntegracao);
            // Sorting by Cod fixes the item order no matter what order the integration returns.
            List<CategoriaSementes> listaCategorias = sementes.RetornaCategoriaSementes().OrderBy(x=>x.Cod).ToList();
            Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox<CategoriaSementes>(comboBox, listaCategorias, true, "Cod", "Descricao");
        }

        /// <summary>
        /// Monta o combo de espécie, puxando da integração IEA
        /// </summary>
        public void MontaComboBoxIntegracoesEstaduaisProdutoSementes(Telerik.Web.UI.RadComboBox comboBox, TipoIntegracao tipoIntegracao, int codIntegracaoEstadualEspecie)
        {
            IntegrarSementes sementes = new IntegrarSementes(db, tipoIntegracao);
            // Products are limited to the given species code and sorted by Cod for a stable order.
            List<ProdutoSementes> listaEspecie = sementes.RetornaProdutoSementes(codIntegracaoEstadualEspecie).OrderBy(x => x.Cod).ToList();
            
            Jalritor.Util.UI.RadComboBoxHelper.MontaComboBox<ProdutoSementes>(comboBox, listaEspecie, true, "Cod", "Descricao");
        }
    }
}
