/*
 * Reads and writes Azure DevOps work items through REST API version 6.0. Lists run a WIQL query
 * and then fetch each hit by id to get its title. Writes turn an entity into a JSON Patch document
 * by reflection over its Path attributes; attachments and inline images are uploaded first so
 * their links can go into the same document. Every request goes through Comunicacao with the Basic
 * credential already prepared in the shared configuration. The lookup, create and update methods
 * share one try/catch shape that hands any failure to AzureDevopsHelper.TrataErro, so they always
 * exit through a plain Exception.
 */
using Jalritor.Integracoes.AzureDevops.Entidades;
using Jalritor.Integracoes.AzureDevops.WorkItem.Entidades;
using Jalritor.Integracoes.AzureDevops.WorkItem.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem
{
    class IntegrarWorkItem
    {
        ConfiguracoesAzureDevops _configuracoesAzureDevops { get; set; }
        internal IntegrarWorkItem(ConfiguracoesAzureDevops configuracoesAzureDevops)
        {
            _configuracoesAzureDevops = configuracoesAzureDevops;
        }

        /// <summary>
        /// Returns the item's CRM activity code. A missing item or a code of 0 is raised as an
        /// error, so a normal return is always nonzero. The initial 0 is never returned, because
        /// every catch rethrows through TrataErro.
        /// </summary>
        internal int RetornaCodigoAtividadesCRM(int idWorkItem)
        {
            int codigoRetorno = 0;
            try
            {
                WorkItemResponse workItemResponse = GetWorkItem(idWorkItem);
                if (workItemResponse == null || workItemResponse.CRMActivityCode == 0)
                    throw new Exception("Atividade não encontrada no Azure Devops");

                codigoRetorno = workItemResponse.CRMActivityCode;
            }
            catch (RegraDeNegocioException e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            catch (WebException e)
            {
                // Passes the whole WebException so that the HTTP response body, not just the
                // exception message, becomes the error text.
                AzureDevopsHelper.TrataErro(e);
            }
            catch (Exception e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            return codigoRetorno;
        }

        /// <summary>
        /// Lists all Epics in WIQL stack-rank order. This costs one query plus one GetWorkItem call
        /// per Epic to read its title, and ids whose fetch deserializes to null are left out.
        /// </summary>
        internal List<Epic> RetornaEpics()
        {
            List<Epic> epics = new List<Epic>();
            try 
            {
                string json = "{\"query\":\"SELECT [System.Id], [System.Title] FROM workitems WHERE [System.WorkItemType] = 'Epic' ORDER BY [Microsoft.VSTS.Common.StackRank]\"}";
                string result = PostWiql(json);
                // WorkItemsEpicResponse keeps only ids, so titles come from the per-item fetch
                // below.
                WorkItemsEpicResponse workItems = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<WorkItemsEpicResponse>(result);
                foreach (WorkItemEpic item in workItems.workItems)
                {
                    WorkItemResponse responseWI = GetWorkItem(item.Id);
                    if(responseWI != null)
                        epics.Add(new Epic() { Codigo = item.Id, Descricao = responseWI.Title });
                }
            }
            catch (RegraDeNegocioException e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            catch (WebException e)
            {
                AzureDevopsHelper.TrataErro(e);
            }
            catch (Exception e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }

            return epics;
        }

        /// <summary>
        /// Lists the Features linked under one Epic, using a link query whose source is that Epic
        /// and whose targets must be Features. MustContain keeps only rows where both sides match.
        /// </summary>
        internal List<Feature> RetornaFeature(int idEpic)
        {
            List<Feature> features = new List<Feature>();
            try
            {
                string json = "{ \"query\": \"SELECT [System.Id], [System.WorkItemType], [System.Title] FROM workitemLinks WHERE" +
                              "([Source].[System.WorkItemType] = 'Epic' AND [Source].[System.State] <> '' AND [Source].[System.Id] = " + idEpic.ToString() + ") " +
                              "AND ([Target].[System.WorkItemType] = 'Feature') " +
                              " ORDER BY [System.Id] MODE (MustContain)\"}";
                string result = PostWiql(json);
                WorkItemFeaturesResponse workItems = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<WorkItemFeaturesResponse>(result);
                foreach (WorkItemFeature item in workItems.workItems)
                {
                    // The link result can list the Epic itself as a target row, so any row whose
                    // target is idEpic is skipped to keep only Features.
                    if (item.Id == idEpic) continue;
                    WorkItemResponse responseWI = GetWorkItem(item.Id);
                    if(responseWI != null)
                        features.Add(new Feature() { Codigo = item.Id, Descricao = responseWI.Title });
                }
            }
            catch (RegraDeNegocioException e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            catch (WebException e)
            {
                AzureDevopsHelper.TrataErro(e);
            }
            catch (Exception e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }

            return features;
        }

        /// <summary>
        /// Validation errors from ValidaCampos leave here as RegraDeNegocioException unchanged,
        /// because the check runs outside the try blocks of Cadastrar and Atualizar. Updates skip
        /// validation entirely.
        /// </summary>
        internal int Integrar(WorkItem.Entidades.WorkItem workItem, bool somenteValidarCampos = false)
        {
            int id = 0;
            if (somenteValidarCampos)
                ValidaCampos(workItem);
            else
            {
                if (workItem.Id == 0)
                {
                    ValidaCampos(workItem);
                    id = Cadastrar(workItem);
                }
                else
                    Atualizar(workItem);
            }
            return id;
        }

        #region [METODOS PRIVADOS]

        /// <summary>
        /// Builds the patch document, uploading attachments and inline images along the way. It
        /// then posts the document to the type-specific endpoint and returns the new id. A null
        /// response or an id of 0 is reported as a failure.
        /// </summary>
        private int Cadastrar(WorkItem.Entidades.WorkItem workItem)
        {
            int idWorkItem = 0;
            try
            {
                string json = MontaJson(workItem);
                WorkItemResponse response = PostWorkItem(workItem.tipoWorkItem, json);
                if (response == null || response.id == 0)
                    throw new Exception("Não foi possível criar o work item no Azure Devops.");

                idWorkItem = Evvavex.Util.ConversorHelper.Int(response.id);
            }
            catch (RegraDeNegocioException e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            catch (WebException e)
            {
                AzureDevopsHelper.TrataErro(e);
            }
            catch (Exception e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            return idWorkItem;
        }

        /// <summary>
        /// Updates the item with the given Id. Field operations use replace, while links and
        /// attachments are still added. A null response or an id of 0 is reported as a failure, and
        /// nothing is returned.
        /// </summary>
        private void Atualizar(WorkItem.Entidades.WorkItem workItem)
        {
            try
            {
                string json = MontaJson(workItem, atualizar: true);
                WorkItemResponse response = PatchWorkItem(workItem.Id, json);
                if (response == null || response.id == 0)
                    throw new Exception("Não foi possível editar o work item no Azure Devops.");
            }
            catch (RegraDeNegocioException e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
            catch (WebException e)
            {
                AzureDevopsHelper.TrataErro(e);
            }
            catch (Exception e)
            {
                AzureDevopsHelper.TrataErro(e.Message);
            }
        }

        /// <summary>
        /// Every item needs a Title. UserStory and Bug also need a Feature id that converts to
        /// nonzero, an AreaPath, a CRMActivityCode and a Team, plus Risk for UserStory or Severity
        /// for Bug. Every other type needs Activity instead. The first missing field stops the
        /// check with a RegraDeNegocioException.
        /// </summary>
        private void ValidaCampos(WorkItem.Entidades.WorkItem workItem)
        {
            if(string.IsNullOrWhiteSpace(workItem.Title))
                throw new RegraDeNegocioException("Title não informado.");

            if (workItem.tipoWorkItem == TipoWorkItem.UserStory || workItem.tipoWorkItem == TipoWorkItem.Bug)
            {
                if (Evvavex.Util.ConversorHelper.Int(workItem.IdFeature) == 0)
                    throw new RegraDeNegocioException("Feature não informada.");

                if (string.IsNullOrWhiteSpace(workItem.AreaPath))
                    throw new RegraDeNegocioException("Area não informada.");

                if (string.IsNullOrWhiteSpace(workItem.CRMActivityCode))
                    throw new RegraDeNegocioException("CRM Activity Cod não informado.");

                if ((workItem.tipoWorkItem == TipoWorkItem.UserStory && string.IsNullOrWhiteSpace(workItem.Risk)) ||
                    (workItem.tipoWorkItem == TipoWorkItem.Bug && string.IsNullOrWhiteSpace(workItem.Severity)))
                    throw new RegraDeNegocioException("Risk não informado.");

                if (string.IsNullOrWhiteSpace(workItem.Team))
                    throw new RegraDeNegocioException("Team não informado.");
            }
            else
            {
                if (string.IsNullOrWhiteSpace(workItem.Activity))
                    throw new RegraDeNegocioException("Activity não informado.");
            }
        }

        /// <summary>
        /// Builds the JSON Patch array by walking every public property. Properties without an
        /// attribute are skipped, as are null values and values whose ToString is empty. The
        /// relation argument picks one of the branches below. Plain fields use add on create and
        /// replace on update; link and attachment operations always use add. Null members, such as
        /// attributes on plain fields, are dropped by NullValueHandling.Ignore when serializing.
        /// </summary>
        private string MontaJson(WorkItem.Entidades.WorkItem workItem, bool atualizar = false)
        {
            List<Model.WorkItem> operacoes = new List<Model.WorkItem>();

            foreach (System.Reflection.PropertyInfo prop in workItem.GetType().GetProperties())
            {
                string path = null;
                string relation = "";
                // Only the first attribute is read. Constructor argument 1 exists even when
                // relation is omitted, because the optional default is stored with the attribute.
                if (prop.CustomAttributes.Count() > 0)
                {
                    path = prop.CustomAttributes.First().ConstructorArguments[0].Value.ToString();
                    relation = prop.CustomAttributes.First().ConstructorArguments[1].Value.ToString();
                }
                // An empty IdsTasks list passes the check below, since a List's ToString is its
                // type name, and then produces no operation.
                object value = prop.GetValue(workItem, null) != null ? (prop.GetValue(workItem, null)) : null;
                if (path != null && value != null && value.ToString() != "")
                {
                    if (relation.Equals("System.LinkTypes.Hierarchy-Reverse"))
                    {
                        // Link URLs join UrlBase and Organizacao directly, so UrlBase needs its
                        // trailing slash here. For example, base "B/", organization "org" and
                        // IdFeature "42" give "B/org/_apis/wit/workItems/42".
                        string url = string.Format("{0}{1}/_apis/wit/workItems/{2}", 
                                                    this._configuracoesAzureDevops.UrlBase, 
                                                    this._configuracoesAzureDevops.Organizacao, 
                                                    value);

                        operacoes.Add(new Model.WorkItem()
                        {
                            op = "add",
                            path = path,
                            value = new Value()
                            {
                                rel = relation,
                                url = url
                            },
                            attributes = new Attributes()
                            {
                                isLocked = false,
                                name = "Parent"
                            }
                        });
                    }
                    else if (relation.Equals("System.LinkTypes.Hierarchy-Forward"))
                    {
                        // Adds one Child link per task id. They all share the /relations/- path,
                        // which in JSON Patch appends each one to the relation list.
                        foreach (int item in (List<int>)value)
                        {
                            string url = string.Format("{0}{1}/_apis/wit/workItems/{2}", 
                                                        this._configuracoesAzureDevops.UrlBase, 
                                                        this._configuracoesAzureDevops.Organizacao, 
                                                        item);

                            operacoes.Add(new Model.WorkItem()
                            {
                                op = "add",
                                path = path,
                                value = new Value()
                                {
                                    rel = relation,
                                    url = url
                                },
                                attributes = new Attributes()
                                {
                                    isLocked = false,
                                    name = "Child"
                                }
                            });
                        }
                    }
                    else if (relation.Equals("System.LinkTypes.Dependency-Reverse"))
                    {
                        string url = string.Format("{0}{1}/_apis/wit/workItems/{2}",
                                                    this._configuracoesAzureDevops.UrlBase,
                                                    this._configuracoesAzureDevops.Organizacao,
                                                    value);

                        operacoes.Add(new Model.WorkItem()
                        {
                            op = "add",
                            path = path,
                            value = new Value()
                            {
                                rel = relation,
                                url = url
                            },
                            attributes = new Attributes()
                            {
                                isLocked = false,
                                name = "Predecessor"
                            }
                        });
                    }
                    else if (relation.Equals("AttachedFile"))
                    {
                        // Each file is uploaded before the patch is sent and linked through the
                        // URL the upload returns. A file whose upload gives an empty URL is left
                        // out without an error.
                        foreach (Entidades.Anexos item in (List<Entidades.Anexos>)value)
                        {
                            var response = PostAnexos(item.Arquivo, item.NomeArquivoComExtencao);
                            if (!string.IsNullOrWhiteSpace(response.url))
                            {
                                operacoes.Add(new Model.WorkItem()
                                {
                                    op = "add",
                                    path = path,
                                    value = new Value()
                                    {
                                        rel = relation,
                                        url = response.url
                                    }
                                });
                            }
                        }
                    }
                    else
                    {
                        // Only these four HTML fields have their inline base64 images moved to
                        // attachments; Solution and the other text fields are sent as given.
                        if (path.Equals("/fields/System.Description") || path.Equals("/fields/Microsoft.VSTS.TCM.ReproSteps") || 
                            path.Equals("/fields/CustomField.InternalDescription") || path.Equals("/fields/CustomField.BusinessAnalysis"))
                        {
                            value = AjustaImagensTexto(value.ToString());
                        }

                        operacoes.Add(new Model.WorkItem()
                        {
                            op = atualizar ? "replace" : "add",
                            path = path,
                            value = value
                        });
                    }
                }
            }

            return Evvavex.Serialization.Json.JsonHelper.SerializeObject(operacoes, Newtonsoft.Json.NullValueHandling.Ignore);
        }

        /// <summary>
        /// Replaces each inline data:image tag with an img tag that points at an uploaded
        /// attachment. Splitting on the opening src text and on " /&gt;" leaves the image payloads
        /// as pieces holding ";base64,". For a payload piece png;base64,DATA" alt="x, the extension
        /// is the text before ';' (png) and the bytes are DATA up to the first quote. The upload is
        /// named with a new GUID plus ".png".
        /// </summary>
        private string AjustaImagensTexto(string texto)
        {
            string[] arraySeparador = new string[] { "src=\"data:image/", "\" />" };
            string[] arrayTexto = texto.Split(arraySeparador, StringSplitOptions.RemoveEmptyEntries);
            texto = String.Empty;
            for (int i = 0; i < arrayTexto.Length; i++)
            {
                if (arrayTexto[i].Contains(";base64,"))
                {
                    string[] arrayBase64 = arrayTexto[i].Split(',');
                    string nomeArquivo = $"{Guid.NewGuid().ToString("N")}.{Evvavex.Util.TextoHelper.Substring(arrayBase64[0], 0, arrayBase64[0].IndexOf(';'))}";
                    string BytesString = Evvavex.Util.TextoHelper.Substring(arrayBase64[1], 0, arrayBase64[1].IndexOf('"'));
                    byte[] utfBytes = Convert.FromBase64String(BytesString);
                    var PostAnexos = this.PostAnexos(utfBytes, nomeArquivo);
                    // Other attributes of the original tag, such as an alt text after the payload,
                    // are not carried into the new tag.
                    texto += $"<img src=\"{PostAnexos.url}\">";
                }
                else if ((i + 1) < arrayTexto.Length && arrayTexto[i + 1].Contains(";base64,"))
                    texto += Evvavex.Util.TextoHelper.Substring(arrayTexto[i], 0, arrayTexto[i].LastIndexOf('<'));
                else
                    texto += arrayTexto[i];
            }
            return texto;
        }

        #region [METODOS API]

        /// <summary>
        /// Fetches one work item within the configured project and returns its deserialized id, CRM
        /// code and title.
        /// </summary>
        private WorkItemResponse GetWorkItem(int idWorkItem)
        {
            string metodo = string.Format("{0}/{1}/_apis/wit/workitems/{2}?api-version=6.0",
                                            this._configuracoesAzureDevops.Organizacao,
                                            this._configuracoesAzureDevops.Projeto,
                                            idWorkItem);
            Comunicacao Comunicacao = new Comunicacao(this._configuracoesAzureDevops.UrlBase, metodo, "");
            string result = Comunicacao.asAuthenticationHeaderBasic(this._configuracoesAzureDevops.TokenAcesso).GetAsync();

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<WorkItemResponse>(result);
        }

        /// <summary>
        /// WIQL queries go to the organization-level endpoint, without the project segment. The raw
        /// JSON text is returned for the caller to deserialize.
        /// </summary>
        private string PostWiql(string jsonConsulta)
        {
            string metodo = string.Format("{0}/_apis/wit/wiql?api-version=6.0",
                                            this._configuracoesAzureDevops.Organizacao);
            Comunicacao Comunicacao = new Comunicacao(this._configuracoesAzureDevops.UrlBase, metodo, "");
            return Comunicacao.asAuthenticationHeaderBasic(this._configuracoesAzureDevops.TokenAcesso).PostJsonAsync(jsonConsulta);
        }

        /// <summary>
        /// The URL segment after '$' is the type's enum description from EnumHelper. The body is
        /// sent with the json-patch media type.
        /// </summary>
        private WorkItemResponse PostWorkItem(TipoWorkItem tipoWorkItem, string json)
        {
            string metodo = string.Format("{0}/{1}/_apis/wit/workitems/${2}?api-version=6.0",
                                            this._configuracoesAzureDevops.Organizacao,
                                            this._configuracoesAzureDevops.Projeto,
                                            Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(tipoWorkItem, true));
            Comunicacao Comunicacao = new Comunicacao(this._configuracoesAzureDevops.UrlBase, metodo, "");
            string result = Comunicacao.asAuthenticationHeaderBasic(this._configuracoesAzureDevops.TokenAcesso).asMediaType("application/json-patch+json").PostJsonAsync(json);

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<WorkItemResponse>(result);
        }

        /// <summary>
        /// Sends the raw bytes as application/octet-stream, with the file name escaped into the
        /// query string. The returned url is what MontaJson and AjustaImagensTexto link to.
        /// </summary>
        private AttachmentResponse PostAnexos(byte[] arquivo, string nomeArquivoComExtensao)
        {
            string metodo = $"{this._configuracoesAzureDevops.Organizacao}/_apis/wit/attachments?fileName={Uri.EscapeDataString(nomeArquivoComExtensao)}&api-version=6.0";
            Comunicacao Comunicacao = new Comunicacao(this._configuracoesAzureDevops.UrlBase, metodo, "");
            string result = Comunicacao.asAuthenticationHeaderBasic(this._configuracoesAzureDevops.TokenAcesso).asMediaType("application/octet-stream").PostJsonAsync(arquivo);

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<AttachmentResponse>(result);
        }

        /// <summary>
        /// Uses the same path as GetWorkItem but sends a PATCH with the json-patch body built for
        /// an update.
        /// </summary>
        private WorkItemResponse PatchWorkItem(int idWorkItem, string json)
        {
            string metodo = string.Format("{0}/{1}/_apis/wit/workitems/{2}?api-version=6.0",
                                            this._configuracoesAzureDevops.Organizacao,
                                            this._configuracoesAzureDevops.Projeto,
                                            idWorkItem);
            Comunicacao Comunicacao = new Comunicacao(this._configuracoesAzureDevops.UrlBase, metodo, "");
            string result = Comunicacao.asAuthenticationHeaderBasic(this._configuracoesAzureDevops.TokenAcesso).asMediaType("application/json-patch+json").PatchJsonAsync(json);

            return Evvavex.Serialization.Json.JsonHelper.DeserializeObject<WorkItemResponse>(result);
        }

        #endregion

        #endregion

    }
}
