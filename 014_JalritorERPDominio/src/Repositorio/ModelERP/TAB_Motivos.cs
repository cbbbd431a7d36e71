/*
 * Entity row of a reason record. Transport documents and their service orders, contracts and their
 * maintenance, MDF-e, invoices, pre-sales and automatic document cancellation routines all
 * reference it. Tipo and Descricao are declared in the class's other part.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Motivos
	{
		/// <summary>
		/// A new reason's eight collections start as empty HashSets. Code can therefore enumerate
		/// them or add rows before saving without checking for null.
		/// </summary>
		public TAB_Motivos()
		{
			this.TAB_ConhecimentosTransporte = new HashSet<TAB_ConhecimentosTransporte>();
			this.TAB_ConhecimentosTransporteOS = new HashSet<TAB_ConhecimentosTransporteOS>();
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
			this.TAB_ContratosManutencoes = new HashSet<TAB_ContratosManutencoes>();
			this.TAB_MDFe = new HashSet<TAB_MDFe>();
			this.TAB_Notas = new HashSet<TAB_Notas>();
			this.TAB_PreVenda = new HashSet<TAB_PreVenda>();
			this.TAB_RotinasAutomaticasCancelamentoDocumentos = new HashSet<TAB_RotinasAutomaticasCancelamentoDocumentos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ConhecimentosTransporte> TAB_ConhecimentosTransporte { get; set; }
		public virtual ICollection<TAB_ConhecimentosTransporteOS> TAB_ConhecimentosTransporteOS { get; set; }
		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
		public virtual ICollection<TAB_ContratosManutencoes> TAB_ContratosManutencoes { get; set; }
		public virtual ICollection<TAB_MDFe> TAB_MDFe { get; set; }
		public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
		public virtual ICollection<TAB_PreVenda> TAB_PreVenda { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasCancelamentoDocumentos> TAB_RotinasAutomaticasCancelamentoDocumentos { get; set; }
	}
}
