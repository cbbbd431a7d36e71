/*
 * Entity for an agronomic prescription: optional client, client registration and application site
 * keys with their ERP navigations, one integration record, and collections of files and
 * recommendations.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
	public partial class agrotoxico_TAB_ReceitaAgronomica
	{
		/// <summary>
		/// The two collections start empty, so files and recommendations can be attached before the
		/// prescription is saved.
		/// </summary>
		public agrotoxico_TAB_ReceitaAgronomica()
		{
			this.agrotoxico_TAB_ReceitaAgronomicaArquivos = new HashSet<agrotoxico_TAB_ReceitaAgronomicaArquivos>();
			this.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes = new HashSet<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// All three keys are nullable, so a prescription can exist in the context before a client
		/// is set.
		/// </summary>
		public int? CodClientes { get; set; }
		public int? CodClientesInscricoes { get; set; }
		public int? CodClientesLocaisAplicacao { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ClientesInscricoes TAB_ClientesInscricoes { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ClientesLocaisAplicacao TAB_ClientesLocaisAplicacao { get; set; }
		/// <summary>
		/// A single reference, not a collection: at most one integration row per prescription.
		/// </summary>
		public virtual agrotoxico_TAB_ReceitaAgronomicaIntegracoes agrotoxico_TAB_ReceitaAgronomicaIntegracoes { get; set; }
		public virtual ICollection<agrotoxico_TAB_ReceitaAgronomicaArquivos> agrotoxico_TAB_ReceitaAgronomicaArquivos { get; set; }
		public virtual ICollection<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes> agrotoxico_TAB_ReceitaAgronomicaRecomendacoes { get; set; }
	}
}
