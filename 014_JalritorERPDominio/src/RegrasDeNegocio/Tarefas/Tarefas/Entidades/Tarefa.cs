/*
 * Defines a task record and an attached Azure DevOps record, both plain property holders; Tarefa
 * can also produce a shallow copy of itself.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesSprints.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas.Entidades
{
    public class Tarefa
    {

        #region Atributos
        public int Cod { get; set; }
        public int CodTarefasTipos { get; set; }
        public int CodUsuarios { get; set; }
        public int CodAtividades { get; set; }
        public int CodAtividadesGrupos { get; set; }
        public int CodContas { get; set; }
        public int CodUsuariosSolicitante { get; set; }
        public int CodConfiguracoesSprint { get; set; }
        public string Titulo { get; set; }
        public string Texto { get; set; }
        public bool EmAtendimento { get; set; }
        public DateTime Previsao { get; set; }
        public string PrevisaoFim { get; set; }
        public string Estimativa { get; set; }
        public bool Concluida { get; set; }
        /// <summary>
        /// Being a non-nullable DateTime, it reads as DateTime.MinValue when it was never set,
        /// unlike the nullable confirmation date.
        /// </summary>
        public DateTime DataFechamento { get; set; }
        /// <summary>
        /// Nullable, so it stays null until a status is assigned.
        /// </summary>
        public TAB_Tarefas.StatusTarefa? CodStatusTarefa { get; set; }
        public int? CodUsuarioConfirmacaoCancelamentoReagamento { get; set; }
        public DateTime? DataConfirmacaoCancelamentoReagamento { get; set; }
        public string Observacao { get; set; }
        public TarefaAzureDevops TarefaAzureDevops { get; set; }
        #endregion


        #region Métodos
        /// <summary>
        /// MemberwiseClone copies fields shallowly: value types and string references are copied,
        /// but the clone shares the same TarefaAzureDevops instance, so changing its properties
        /// through either copy changes both.
        /// </summary>
        public Tarefa ClonarEntidade()
        {
            return (Tarefa)MemberwiseClone();
        }
        #endregion
    }
    #region Classs Tarefa Azure DevOps
    public class TarefaAzureDevops
    {

        #region Atributos
        public int Cod { get; set; }
        public int IdAzureDevops { get; set; }
        public decimal PlanningPoker { get; set; }
        public decimal OriginalEstimate { get; set; }
        public decimal Remaining { get; set; }
        public decimal Completed { get; set; }
        public string Tags { get; set; }
        /// <summary>
        /// Object reference, so a clone of the owning Tarefa reaches the same ConfiguracoesSprint
        /// instance through the shared TarefaAzureDevops.
        /// </summary>
        public ConfiguracoesSprint ConfiguracoesSprint { get; set; }
        #endregion
    }
    #endregion
}
