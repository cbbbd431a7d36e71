/*
 * A customer's registration, with its coordinates and the customer it belongs to. The address and
 * status fields and Validar are declared in the other partial parts. Each of the five sets holds
 * the rows of one entity type that reference this registration.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesInscricoes
	{
		/// <summary>
		/// The sets start empty, so a new registration can take child rows before it is saved.
		/// </summary>
		public TAB_ClientesInscricoes()
		{
			this.TAB_ClientesAreas = new HashSet<TAB_ClientesAreas>();
			this.TAB_ClientesLocaisAplicacao = new HashSet<TAB_ClientesLocaisAplicacao>();
			this.TAB_ProcessoClassificacaoSementes = new HashSet<TAB_ProcessoClassificacaoSementes>();
			this.agrotoxico_TAB_ReceitaAgronomica = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomica>();
			this.rastreabilidade_TAB_InscricoesCampos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos>();
		}

		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		/// <summary>
		/// Nullable, so a registration may exist with no customer and a null TAB_Clientes.
		/// </summary>
		public int? CodClientes { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual ICollection<TAB_ClientesAreas> TAB_ClientesAreas { get; set; }
		public virtual ICollection<TAB_ClientesLocaisAplicacao> TAB_ClientesLocaisAplicacao { get; set; }
		public virtual ICollection<TAB_ProcessoClassificacaoSementes> TAB_ProcessoClassificacaoSementes { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_ReceitaAgronomica> agrotoxico_TAB_ReceitaAgronomica { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos> rastreabilidade_TAB_InscricoesCampos { get; set; }
	}
}
