/*
 * Describes a work item to create or update. Each attributed property names the JSON Patch path it
 * is written to; for link properties, the relation type decides how MontaJson turns the value into
 * a link. Properties without an attribute, such as tipoWorkItem, are never sent. The constructor
 * starts IdsTasks as an empty list, so it is not null unless it is set to null.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Entidades
{
    public class WorkItem
    {
        public WorkItem()
        {
            IdsTasks = new List<int>();
        }

        #region [PROPRIEDADES]

        /// <summary>
        /// Picks the work item type segment of the create URL and decides which fields ValidaCampos
        /// requires. It is not sent as a field because it has no Path attribute.
        /// </summary>
        public TipoWorkItem tipoWorkItem { get; set; }

        /// <summary>
        /// A nonzero Id makes Integrar update this item instead of creating one.
        /// </summary>
        [Path("/fields/System.Id")]
        public int Id { get; set; }

        [Path("/fields/CustomField.CRMActivityCode", "")]
        public string CRMActivityCode { get; set; }

        [Path("/fields/CustomField.CRMActivityCodesWaiting")]
        public string CRMActivityCodesWaiting { get; set; }

        [Path("/fields/System.Title")]
        public string Title { get; set; }

        [Path("/fields/System.Description")]
        public string Description { get; set; }

        [Path("/fields/Microsoft.VSTS.TCM.ReproSteps")]
        public string ReproSteps { get; set; }

        [Path("/fields/CustomField.InternalDescription")]
        public string InternalDescription { get; set; }

        [Path("/fields/CustomField.BusinessAnalysis")]
        public string BusinessAnalysis { get; set; }

        [Path("/fields/CustomField.Solution")]
        public string Solution { get; set; }

        [Path("/fields/CustomField.Esforco")]
        public string Esforco { get; set; }

        [Path("/fields/CustomField.Equipe")]
        public string Equipe { get; set; }

        [Path("/fields/System.AreaPath")]
        public string AreaPath { get; set; }

        [Path("/fields/System.IterationPath")]
        public string IterationPath { get; set; }

        [Path("/fields/CustomField.Prevision")]
        public string Prevision { get; set; }

        [Path("/fields/Microsoft.VSTS.Common.Risk")]
        public string Risk { get; set; }

        [Path("/fields/Microsoft.VSTS.Common.Severity")]
        public string Severity { get; set; }

        [Path("/fields/Microsoft.VSTS.Common.Priority")]
        public string Priority { get; set; }

        [Path("/fields/CustomField.Team")]
        public string Team { get; set; }

        [Path("/fields/Microsoft.VSTS.Common.Activity")]
        public string Activity { get; set; }

        /// <summary>
        /// Id of the parent, sent as a Parent link. UserStory and Bug must carry one that converts
        /// to a nonzero number.
        /// </summary>
        [Path("/relations/-", relation: "System.LinkTypes.Hierarchy-Reverse")]
        public string IdFeature { get; set; }

        /// <summary>
        /// Each id becomes its own Child link; an empty list adds no operation.
        /// </summary>
        [Path("/relations/-", relation: "System.LinkTypes.Hierarchy-Forward")]
        public List<int> IdsTasks { get; set; }

        [Path("/relations/-", relation: "System.LinkTypes.Dependency-Reverse")]
        public string IdTaskPredecessora { get; set; }

        [Path("/relations/-", relation: "AttachedFile")]
        public List<Anexos> Anexos { get; set; }

        #endregion

    }

    public class Anexos 
    {
        public string NomeArquivoComExtencao { get; set; }
        public byte[] Arquivo { get; set; }
    }

    /// <summary>
    /// MontaJson reads this through the first custom attribute's constructor arguments. It must
    /// therefore stay the only attribute on these properties, with path first and relation second.
    /// </summary>
    [AttributeUsage(AttributeTargets.All, Inherited = false, AllowMultiple = false)]
    sealed class PathAttribute : Attribute
    {
        public PathAttribute(string path, string relation = "")
        {
            Path = path;
            Relation = relation;
        }

        public string Path { get; }
        public string Relation { get; }

    }
}
