/*
 * CRM project entity. It belongs to a client, an activity group, a project type and a project
 * status through non-nullable codes, and may name a sponsor contact and a technical contact. It
 * owns ten child collections (activities, agenda, forecast changes, files, stages, members, news,
 * resources, requirements and risks), and the constructor creates all of them empty. Its Validar
 * overload passes the operation type and database context to the parameterless validation it gets
 * as an EntidadeRN.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Projetos : EntidadeRN
	{
		/// <summary>
		/// All ten child sets start empty so a new project can collect children before its first
		/// save.
		/// </summary>
		public crm_TAB_Projetos()
		{
			this.crm_TAB_Atividades = new HashSet<crm_TAB_Atividades>();
			this.crm_TAB_ProjetosAgenda = new HashSet<crm_TAB_ProjetosAgenda>();
			this.crm_TAB_ProjetosAlteracoesPrevisao = new HashSet<crm_TAB_ProjetosAlteracoesPrevisao>();
			this.crm_TAB_ProjetosArquivos = new HashSet<crm_TAB_ProjetosArquivos>();
			this.crm_TAB_ProjetosEtapas = new HashSet<crm_TAB_ProjetosEtapas>();
			this.crm_TAB_ProjetosMembros = new HashSet<crm_TAB_ProjetosMembros>();
			this.crm_TAB_ProjetosNoticias = new HashSet<crm_TAB_ProjetosNoticias>();
			this.crm_TAB_ProjetosRecursos = new HashSet<crm_TAB_ProjetosRecursos>();
			this.crm_TAB_ProjetosRequisitos = new HashSet<crm_TAB_ProjetosRequisitos>();
			this.crm_TAB_ProjetosRiscos = new HashSet<crm_TAB_ProjetosRiscos>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// CodClientes, CodAtividadesGrupos, CodProjetosTipos and CodProjetosStatus are plain int,
		/// so every project row must carry all four; their navigations are declared further down.
		/// </summary>
		public int CodClientes { get; set; }
		public int CodAtividadesGrupos { get; set; }
		public int CodProjetosTipos { get; set; }
		public int CodProjetosStatus { get; set; }
		/// <summary>
		/// Null means no forecast hours were set, which is not the same as zero.
		/// </summary>
		public int? HorasPrevista { get; set; }
		public string Descricao { get; set; }
		/// <summary>
		/// The responsible user code is required; the sponsor and technical contact codes may be
		/// null.
		/// </summary>
		public int CodUsuariosResponsavel { get; set; }
		public int? CodContatosPatrocinador { get; set; }
		public int? CodContatosResponsavelTecnico { get; set; }
		/// <summary>
		/// DataCriacao is required; the finish and forecast dates are nullable, so null means the
		/// date is not set.
		/// </summary>
		public DateTime DataCriacao { get; set; }
		public DateTime? DataFinalizacao { get; set; }
		public DateTime? DataPrevisaoEntrega { get; set; }
		public string Texto { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
		public virtual crm_TAB_ProjetosStatus crm_TAB_ProjetosStatus { get; set; }
		public virtual crm_TAB_ProjetosTipos crm_TAB_ProjetosTipos { get; set; }
		public virtual ICollection<crm_TAB_Atividades> crm_TAB_Atividades { get; set; }
		public virtual ICollection<crm_TAB_ProjetosAgenda> crm_TAB_ProjetosAgenda { get; set; }
		public virtual ICollection<crm_TAB_ProjetosAlteracoesPrevisao> crm_TAB_ProjetosAlteracoesPrevisao { get; set; }
		public virtual ICollection<crm_TAB_ProjetosArquivos> crm_TAB_ProjetosArquivos { get; set; }
		public virtual ICollection<crm_TAB_ProjetosEtapas> crm_TAB_ProjetosEtapas { get; set; }
		public virtual ICollection<crm_TAB_ProjetosMembros> crm_TAB_ProjetosMembros { get; set; }
		public virtual ICollection<crm_TAB_ProjetosNoticias> crm_TAB_ProjetosNoticias { get; set; }
		public virtual ICollection<crm_TAB_ProjetosRecursos> crm_TAB_ProjetosRecursos { get; set; }
		public virtual ICollection<crm_TAB_ProjetosRequisitos> crm_TAB_ProjetosRequisitos { get; set; }
		public virtual ICollection<crm_TAB_ProjetosRiscos> crm_TAB_ProjetosRiscos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Both values are stored before the parameterless Validar runs, so they are in place
			// when that call starts.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
