/*
 * Entity for a CRM activity that also takes part in business-rule validation through EntidadeRN.
 * It carries a required group key, optional keys to project, account, SLA, sprint, type, priority,
 * project stage and four product levels, free texts (description, internal description, analysis,
 * solution), a value, a finished flag and an Azure DevOps work item id. Each key has its
 * navigation, and fourteen child collections hang off the activity. Validar sets the operation and
 * context before running the checks.
 */
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.Util;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Atividades : EntidadeRN
	{
		/// <summary>
		/// Every collection is set to an empty HashSet, so children can be added to a new activity
		/// without null checks; two of them hold crm_TAB_AtividadesVinculos, one for each
		/// relationship that link table has with activities.
		/// </summary>
		public crm_TAB_Atividades()
		{
			this.TAB_Tarefas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Tarefas>();
			this.crm_TAB_AtividadesAlteracoesPrevisao = new HashSet<crm_TAB_AtividadesAlteracoesPrevisao>();
			this.crm_TAB_AtividadesAlteracoesPrioridades = new HashSet<crm_TAB_AtividadesAlteracoesPrioridades>();
			this.crm_TAB_AtividadesArquivos = new HashSet<crm_TAB_AtividadesArquivos>();
			this.crm_TAB_AtividadesAvaliacoes = new HashSet<crm_TAB_AtividadesAvaliacoes>();
			this.crm_TAB_AtividadesCamposEspecificosNew = new HashSet<crm_TAB_AtividadesCamposEspecificosNew>();
			this.crm_TAB_AtividadesDocumentos = new HashSet<crm_TAB_AtividadesDocumentos>();
			this.crm_TAB_AtividadesHistorico = new HashSet<crm_TAB_AtividadesHistorico>();
			this.crm_TAB_AtividadesLog = new HashSet<crm_TAB_AtividadesLog>();
			this.crm_TAB_AtividadesMatriz = new HashSet<crm_TAB_AtividadesMatriz>();
			this.crm_TAB_AtividadesParticipantes = new HashSet<crm_TAB_AtividadesParticipantes>();
			this.crm_TAB_AtividadesProdutos = new HashSet<crm_TAB_AtividadesProdutos>();
			this.crm_TAB_AtividadesVinculos = new HashSet<crm_TAB_AtividadesVinculos>();
			this.crm_TAB_AtividadesVinculos_Sucessor = new HashSet<crm_TAB_AtividadesVinculos>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public int? CodProjetos { get; set; }
		/// <summary>
		/// The only non-nullable foreign key: every activity must name a group, and an unset value
		/// stays 0.
		/// </summary>
		public int CodAtividadesGrupos { get; set; }
		public int? CodContas { get; set; }
		public int? CodSLA { get; set; }
		public int? CodConfiguracoesSprint { get; set; }
		public int? CodAtividadesTipos { get; set; }
		public int? CodAtividadesPrioridades { get; set; }
		public int? CodProjetosEtapas { get; set; }
		public string Descricao { get; set; }
		public string DescricaoInterna { get; set; }
		public string Analise { get; set; }
		public string Solucao { get; set; }
		/// <summary>
		/// Nullable, so readers must handle null besides true and false.
		/// </summary>
		public bool? Finalizada { get; set; }
		/// <summary>
		/// Nullable: an activity without a linked work item keeps null here.
		/// </summary>
		public int? IdIntegracaoAzureDevops { get; set; }
		/// <summary>
		/// The four product levels are independent nullable keys; nothing in this entity requires a
		/// lower level to have the one above it set.
		/// </summary>
		public int? CodProdutos { get; set; }
		public int? CodProdutosItem { get; set; }
		public int? CodProdutosSubItem { get; set; }
		public int? CodProdutosQuartoNivel { get; set; }

		public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
		public virtual crm_TAB_AtividadesPrioridades crm_TAB_AtividadesPrioridades { get; set; }
		public virtual crm_TAB_AtividadesTipos crm_TAB_AtividadesTipos { get; set; }
		public virtual crm_TAB_ConfiguracoesSprint crm_TAB_ConfiguracoesSprint { get; set; }
		public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
		public virtual crm_TAB_ProjetosEtapas crm_TAB_ProjetosEtapas { get; set; }
		public virtual crm_TAB_SLA crm_TAB_SLA { get; set; }
		/// <summary>
		/// CodContas resolves to crm_V_Contas, not to a TAB_ entity.
		/// </summary>
		public virtual crm_V_Contas crm_V_Contas { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Tarefas> TAB_Tarefas { get; set; }
		public virtual ICollection<crm_TAB_AtividadesAlteracoesPrevisao> crm_TAB_AtividadesAlteracoesPrevisao { get; set; }
		public virtual ICollection<crm_TAB_AtividadesAlteracoesPrioridades> crm_TAB_AtividadesAlteracoesPrioridades { get; set; }
		public virtual ICollection<crm_TAB_AtividadesArquivos> crm_TAB_AtividadesArquivos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesAvaliacoes> crm_TAB_AtividadesAvaliacoes { get; set; }
		public virtual ICollection<crm_TAB_AtividadesCamposEspecificosNew> crm_TAB_AtividadesCamposEspecificosNew { get; set; }
		public virtual ICollection<crm_TAB_AtividadesDocumentos> crm_TAB_AtividadesDocumentos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesHistorico> crm_TAB_AtividadesHistorico { get; set; }
		public virtual ICollection<crm_TAB_AtividadesLog> crm_TAB_AtividadesLog { get; set; }
		public virtual ICollection<crm_TAB_AtividadesMatriz> crm_TAB_AtividadesMatriz { get; set; }
		public virtual ICollection<crm_TAB_AtividadesParticipantes> crm_TAB_AtividadesParticipantes { get; set; }
		public virtual ICollection<crm_TAB_AtividadesProdutos> crm_TAB_AtividadesProdutos { get; set; }
		public virtual ICollection<crm_TAB_AtividadesVinculos> crm_TAB_AtividadesVinculos { get; set; }
		/// <summary>
		/// The second collection of the same link type, on the _Sucessor side of the relationship.
		/// </summary>
		public virtual ICollection<crm_TAB_AtividadesVinculos> crm_TAB_AtividadesVinculos_Sucessor { get; set; }

		/// <summary>
		/// Runs the activity's validation for the operation before the caller saves it; origem tells
		/// the screen or integration the change came from.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, Origem origem)
		{
			// Set before Validar() so the base validation sees this call's operation and context
			// rather than values left from an earlier call on the same instance.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
