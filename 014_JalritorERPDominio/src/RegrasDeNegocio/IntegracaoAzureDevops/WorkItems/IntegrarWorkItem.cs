/*
 * Turns CRM activities into Azure DevOps work items and records the resulting work item id on each
 * activity. For every activity code, Integrar has MontaClasse build a Story or Bug from the
 * activity row. It sends that item once, then optionally creates analysis, development and test
 * tasks chained by predecessor. It sends the parent again with the collected task ids and saves
 * the returned id on the activity. Each public method loads the configuration through the shared
 * context and builds its own AzureDevops client; the remaining methods update a forecast date or
 * read epics, features and the CRM code linked to a work item.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos.AjustaImagens;
using Jalritor.Integracoes.AzureDevops;
using Jalritor.Integracoes.AzureDevops.WorkItem.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using Jalritor.Util.UI;
using System.IO;
using Telerik.Web.UI;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Integracoes.AzureDevops.Template.Model;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAzureDevops.WorkItems
{
    using Integracoes = Jalritor.Integracoes;
    using Anexos = Jalritor.Integracoes.AzureDevops.WorkItem.Entidades.Anexos;
    public class IntegrarWorkItem
    {
        /// <summary>
        /// Context shared by every method: it is queried for activities, contacts and links, saved
        /// in Integrar, and supplies the session client code in CarregaAnexos.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// A null context is replaced by a new one created here, so callers may pass null.
        /// </summary>
        public IntegrarWorkItem(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// An area of "0" means no area, and an empty titulo keeps the activity's own title. Risk
        /// becomes Risk for a Story and Severity for a Bug. Tasks are chained: with criarTaskDev
        /// and criarTaskTeste true but criarTaskAnalise false, the development task has no
        /// predecessor and the test task points to the development task.
        /// </summary>
        public void Integrar(List<int> codAtividades, int idFeature, string area, string risk, string titulo = "", bool criarTaskAnalise = false, bool criarTaskDev = false, bool criarTaskTeste = false)
        {
            try
            {
                // Configuration and client are created once per call and reused for every activity
                // in the list.
                ConfiguracoesAzureDevops parametrosAzureDevops = new IntegracaoAzureDevops(_db).CarregaConfiguracoes();
                Integracoes.AzureDevops.AzureDevops azureDevops = new Integracoes.AzureDevops.AzureDevops(parametrosAzureDevops);

                // Each activity is fully integrated and saved before the next one starts, so a
                // failure partway leaves the earlier activities already linked.
                foreach (int item in codAtividades)
                {
                    var workItemStoryBug = MontaClasse(item, idFeature, area, risk, titulo);
                    // First send uses true and happens before any task exists; its return value is
                    // not kept here.
                    azureDevops.IntegrarWorkItem(workItemStoryBug, true);

                    // Id of the most recently created task, passed on so the next task names it as
                    // predecessor; 0 means none.
                    var idTaskPredecessora = 0;
                    if (criarTaskAnalise)
                    {
                        TemplateResponse templateConfiguracode = azureDevops.RetornaTemplate_Analise(workItemStoryBug.tipoWorkItem);
                        // The analysis task always starts the chain, so it is created with no
                        // predecessor.
                        idTaskPredecessora = CriaTaskAzureDevops(azureDevops, templateConfiguracode, workItemStoryBug, idIntegracaoFilha: 0);
                        workItemStoryBug.IdsTasks.Add(idTaskPredecessora);
                    }

                    if (criarTaskDev)
                    {
                        TemplateResponse templateConfiguracode = azureDevops.RetornaTemplate_Desenvolvimento(workItemStoryBug.tipoWorkItem);
                        idTaskPredecessora = CriaTaskAzureDevops(azureDevops, templateConfiguracode, workItemStoryBug, idTaskPredecessora);
                        workItemStoryBug.IdsTasks.Add(idTaskPredecessora);
                    }

                    if (criarTaskTeste)
                    {
                        TemplateResponse templateConfiguracode = azureDevops.RetornaTemplate_Teste(workItemStoryBug.tipoWorkItem);
                        idTaskPredecessora = CriaTaskAzureDevops(azureDevops, templateConfiguracode, workItemStoryBug, idTaskPredecessora);
                        workItemStoryBug.IdsTasks.Add(idTaskPredecessora);
                    }

                    // Second send happens after IdsTasks has been filled, and the id it returns is
                    // the one stored on the activity.
                    int idIntegracao = azureDevops.IntegrarWorkItem(workItemStoryBug, false);

                    // The entity is marked Modified and saved inside the loop so each activity's
                    // link is persisted immediately.
                    crm_TAB_Atividades Atividade = _db.crm_TAB_Atividades.Find(item);
                    Atividade.IdIntegracaoAzureDevops = idIntegracao;
                    _db.Entry(Atividade).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a business-rule exception carrying only the message
                // and the original inner exception.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Throws for code 0 or when no activity with that code exists; otherwise every HTML field
        /// is passed through the image adjustment for this activity.
        /// </summary>
        private Integracoes.AzureDevops.WorkItem.Entidades.WorkItem MontaClasse(int codAtividades, int idFeature, string area, string risk, string titulo = "")
        {
            if (codAtividades == 0)
                throw new Exception("Código da Atividade não informado.");

            // Only the exact string "0" is cleared; a null area fails at this call.
            if (area.Equals("0"))
                area = "";

            var queryAtividade = _db.crm_TAB_Atividades.Where(ati => ati.Cod == codAtividades);

            // UsuarioAbertura is the contact of the user on the lowest-Cod log entry, and
            // UsuarioAnaliseNegocios that of the earliest entry with status 144. A null user
            // becomes 0, matching only a contact with Cod 0. AtividadesVinculadas lists successors
            // for which this activity is the predecessor.
            var retorno = queryAtividade.Select(ati => new Atividade
            {
                Titulo = ati.Titulo,
                Descricao = ati.Descricao,
                DescricaoInterna = ati.DescricaoInterna,
                Analise = ati.Analise,
                Solucao = ati.Solucao,
                CodAtividadesTipos = ati.CodAtividadesTipos,
                CodAtividadesPrioridades = ati.CodAtividadesPrioridades,
                Cliente = ati.CodContas + " - " + ati.crm_V_Contas.Descricao,
                DataAbertura = ati.DataAbertura,
                DataPrevisao = ati.DataPrevisao,
                UsuarioAbertura = _db.TAB_Contatos.Where(usu => usu.Cod == ati.crm_TAB_AtividadesLog.OrderBy(x => x.Cod).Select(x => x.CodUsuarios ?? 0).Take(1).FirstOrDefault()).Select(usu => usu.Descricao).FirstOrDefault(),
                UsuarioAnaliseNegocios = _db.TAB_Contatos.Where(usu => usu.Cod == ati.crm_TAB_AtividadesLog.OrderBy(x => x.Cod).Where(x => x.Status == 144).Select(x => x.CodUsuarios ?? 0).Take(1).FirstOrDefault()).Select(usu => usu.Descricao).FirstOrDefault(),
                AtividadesVinculadas = _db.crm_TAB_AtividadesVinculos.Where(vinc => vinc.CodAtividadesAntecessor == codAtividades).Select(vinc => vinc.CodAtividadesSucessor).ToList()
            }).FirstOrDefault();

            if (retorno == null)
                throw new Exception("Atividade não encontrada.");

            Integracoes.AzureDevops.WorkItem.Entidades.WorkItem workItemAzureDevops = new Integracoes.AzureDevops.WorkItem.Entidades.WorkItem();
            // A missing type defaults to 24, which DefineTipoWorkItem maps to Story.
            workItemAzureDevops.tipoWorkItem = DefineTipoWorkItem(retorno.CodAtividadesTipos ?? 24);

            AjustaImagensAtividades ajustaImagensAtividades = new AjustaImagensAtividades(codAtividades, _db);

            // Story and Bug put the description and the risk into different fields.
            if (workItemAzureDevops.tipoWorkItem == TipoWorkItem.Story)
            {
                workItemAzureDevops.Risk = risk;
                workItemAzureDevops.Description = ajustaImagensAtividades.AjustarImagensBase64(retorno.Descricao);
            }
            else
            {
                workItemAzureDevops.Severity = risk;
                workItemAzureDevops.ReproSteps = ajustaImagensAtividades.AjustarImagensBase64(retorno.Descricao);
            }

            // Only an exactly empty titulo falls back to the activity title; a null titulo leaves
            // Title null.
            workItemAzureDevops.Title = titulo == "" ? retorno.Titulo : titulo;
            workItemAzureDevops.InternalDescription = ajustaImagensAtividades.AjustarImagensBase64(AjustaDescricaoInterna(retorno));
            workItemAzureDevops.BusinessAnalysis = ajustaImagensAtividades.AjustarImagensBase64(AjustaAnaliseNegocios(retorno));
            workItemAzureDevops.Solution = ajustaImagensAtividades.AjustarImagensBase64(retorno.Solucao);
            workItemAzureDevops.CRMActivityCode = codAtividades.ToString();
            // Linked successors become a comma list, for example codes 15 and 22 give "15,22"; no
            // links give an empty string.
            workItemAzureDevops.CRMActivityCodesWaiting = string.Join(",", retorno.AtividadesVinculadas.ToArray());
            workItemAzureDevops.AreaPath = area;
            // The time of day is dropped and replaced by a fixed 03:00 UTC; a missing date leaves
            // Prevision null.
            workItemAzureDevops.Prevision = retorno.DataPrevisao?.ToString("yyyy-MM-ddT03:00:00Z");
            // A missing priority becomes 0, which AjustaPriority maps to "3".
            workItemAzureDevops.Priority = AjustaPriority(retorno.CodAtividadesPrioridades ?? 0);
            // A missing type becomes 0 here, which yields "2 - Maintenance", while the tipo
            // default at the top of this method makes the same item a Story.
            workItemAzureDevops.Team = AjustaTeam(retorno.CodAtividadesTipos ?? 0);
            workItemAzureDevops.IdFeature = idFeature.ToString();
            workItemAzureDevops.Anexos = CarregaAnexos(codAtividades);
            return workItemAzureDevops;
        }

        /// <summary>
        /// Only type 27 is a Bug; every other code, including the default 24, is a Story.
        /// </summary>
        private TipoWorkItem DefineTipoWorkItem(int codAtividadesTipos)
        {
            if (codAtividadesTipos == 27)
                return TipoWorkItem.Bug;

            return TipoWorkItem.Story;
        }

        /// <summary>
        /// Builds an HTML header with client, opening user and opening date, then appends the
        /// internal description. Null values format as empty text, and the date uses the current
        /// culture's default format.
        /// </summary>
        private string AjustaDescricaoInterna(Atividade atividade)
        {
            string retorno = "";
            retorno += string.Format("<div><b>Cliente:</b>&nbsp;{0}</div>", atividade.Cliente);
            retorno += string.Format("<div><b>Usuário Abertura:</b>&nbsp;{0}</div>", atividade.UsuarioAbertura);
            retorno += string.Format("<div><b>Data Abertura:</b>&nbsp;{0}</div>", atividade.DataAbertura);
            retorno += string.Format("</br>{0}", atividade.DescricaoInterna);

            return retorno;
        }

        /// <summary>
        /// The analyst header is added only when a name was found; otherwise the analysis text is
        /// returned unchanged, possibly null.
        /// </summary>
        private string AjustaAnaliseNegocios(Atividade atividade)
        {
            if (!string.IsNullOrWhiteSpace(atividade.UsuarioAnaliseNegocios))
            {
                string retorno = string.Format("<div><b>Analista:</b>&nbsp;{0}</div>", atividade.UsuarioAnaliseNegocios);
                retorno += string.Format("</br>{0}", atividade.Analise);
                return retorno;
            }
            else
                return atividade.Analise;
        }

        /// <summary>
        /// Reverses the CRM scale: 1 gives "3", 2 gives "2", 3 gives "1", and any other code,
        /// including 0, gives "3".
        /// </summary>
        private string AjustaPriority(int codAtividadesPrioridades)
        {
            switch (codAtividadesPrioridades)
            {
                case 1:
                    return "3";
                case 2:
                    return "2";
                case 3:
                    return "1";
                default:
                    return "3";
            }
        }



        /// <summary>
        /// Receives the activity type code from MontaClasse. Types 24 and 42 map to "1 -
        /// Evolution"; every other code, including 0, maps to "2 - Maintenance".
        /// </summary>
        private string AjustaTeam(int codAtividadesPrioridades)
        {
            switch (codAtividadesPrioridades)
            {
                case 22:
                case 27:
                case 30:
                case 37:
                case 38:
                case 40:
                    return "2 - Maintenance";

                case 24:
                    return "1 - Evolution";

                case 42:
                    return "1 - Evolution";

                default:
                    return "2 - Maintenance";
            }
        }

        /// <summary>
        /// Reads every file in the activity's folder fully into memory as an attachment. The path
        /// is resolved through the current HTTP request, so this needs a request context; a missing
        /// folder yields an empty list.
        /// </summary>
        private List<Anexos> CarregaAnexos(int codAtividades)
        {
            List<Anexos> anexos = new List<Anexos>();
            PathCliente PathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            string caminhoArquivo = PathCliente.CRMAtividadesArquivos(codAtividades);
            string path = HttpContext.Current.Request.MapPath(caminhoArquivo);
            if (Directory.Exists(path))
            {
                string[] Arquivos = Directory.GetFiles(path, "*");
                string NomeArquivo = "";

                foreach (string Arquivo in Arquivos)
                {
                    NomeArquivo = Path.GetFileName(Arquivo);
                    anexos.Add(new Anexos()
                    {
                        NomeArquivoComExtencao = NomeArquivo,
                        Arquivo = File.ReadAllBytes(Arquivo)
                    });
                }
            }
            return anexos;
        }

        /// <summary>
        /// Builds a Task from the template, prefixing its title to the parent's title and copying
        /// priority and area from the parent. A predecessor is set only for a positive id, and the
        /// id returned by the integration call is returned.
        /// </summary>
        private int CriaTaskAzureDevops(Integracoes.AzureDevops.AzureDevops azureDevops, TemplateResponse template, Integracoes.AzureDevops.WorkItem.Entidades.WorkItem workItemStoryBug, int idIntegracaoFilha = 0)
        {
            string idTaskPredecessora = null;
            if (idIntegracaoFilha > 0)
                idTaskPredecessora = idIntegracaoFilha.ToString();

            Integracoes.AzureDevops.WorkItem.Entidades.WorkItem workItemTask = new Integracoes.AzureDevops.WorkItem.Entidades.WorkItem()
            {
                tipoWorkItem = TipoWorkItem.Task,
                Title = $"{template.Title} {workItemStoryBug.Title}",
                Description = template.Description,
                Equipe = template.Equipe,
                Esforco = template.Esforco,
                Activity = template.Activity,
                Priority = workItemStoryBug.Priority,
                AreaPath = workItemStoryBug.AreaPath,
                IterationPath = template.IterationPath,
                IdTaskPredecessora = idTaskPredecessora
            };
            return azureDevops.IntegrarWorkItem(workItemTask, false);
        }

        /// <summary>
        /// Sends a work item carrying only the id and the new forecast, using the same fixed 03:00
        /// UTC time; unlike the other public methods, failures are not wrapped.
        /// </summary>
        public void AtualizarPrevisao(int idIntegracaoAzureDevops, DateTime dataPrevisao)
        {
            ConfiguracoesAzureDevops parametrosAzureDevops = new IntegracaoAzureDevops(_db).CarregaConfiguracoes();
            Integracoes.AzureDevops.AzureDevops azureDevops = new Integracoes.AzureDevops.AzureDevops(parametrosAzureDevops);

            Integracoes.AzureDevops.WorkItem.Entidades.WorkItem workItemAzureDevops = new Integracoes.AzureDevops.WorkItem.Entidades.WorkItem();
            workItemAzureDevops.Id = idIntegracaoAzureDevops;
            workItemAzureDevops.Prevision = dataPrevisao.ToString("yyyy-MM-ddT03:00:00Z");

            azureDevops.IntegrarWorkItem(workItemAzureDevops, false);
        }

        /// <summary>
        /// Asks Azure DevOps for the CRM activity code linked to the given work item.
        /// </summary>
        public int RetornaCodigoAtividadesCRM(int idWorkItem)
        {
            try
            {
                ConfiguracoesAzureDevops parametrosAzureDevops = new IntegracaoAzureDevops(_db).CarregaConfiguracoes();
                Integracoes.AzureDevops.AzureDevops azureDevops = new Integracoes.AzureDevops.AzureDevops(parametrosAzureDevops);
                return azureDevops.RetornaCodigoAtividadeCRM(idWorkItem);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        /// Lists the epics available in the configured Azure DevOps project.
        /// </summary>
        public List<Epic> RetornaEpics()
        {
            try
            {
                ConfiguracoesAzureDevops parametrosAzureDevops = new IntegracaoAzureDevops(_db).CarregaConfiguracoes();
                Integracoes.AzureDevops.AzureDevops azureDevops = new Integracoes.AzureDevops.AzureDevops(parametrosAzureDevops);
                return azureDevops.RetornaEpics();
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }

        }

        /// <summary>
        /// Lists the features that belong to the given epic.
        /// </summary>
        public List<Feature> RetornaFeature(int idEpic)
        {
            try
            {
                ConfiguracoesAzureDevops parametrosAzureDevops = new IntegracaoAzureDevops(_db).CarregaConfiguracoes();
                Integracoes.AzureDevops.AzureDevops azureDevops = new Integracoes.AzureDevops.AzureDevops(parametrosAzureDevops);
                return azureDevops.RetornaFeature(idEpic);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }



        /// <summary>
        /// Target of the single projection query in MontaClasse; IdIntegracaoAzureDevops is never
        /// filled by that query.
        /// </summary>
        private class Atividade
        {
            public int? IdIntegracaoAzureDevops { get; set; }
            public string Titulo { get; set; }
            public string Descricao { get; set; }
            public string DescricaoInterna { get; set; }
            public string Analise { get; set; }
            public string Solucao { get; set; }
            public int? CodAtividadesTipos { get; set; }
            public int? CodAtividadesPrioridades { get; set; }
            public List<int> AtividadesVinculadas { get; set; }
            public string Cliente { get; set; }
            public string UsuarioAnaliseNegocios { get; set; }
            public string UsuarioAbertura { get; set; }
            public DateTime? DataAbertura { get; set; }
            public DateTime? DataPrevisao { get; set; }
        }
    }
}
