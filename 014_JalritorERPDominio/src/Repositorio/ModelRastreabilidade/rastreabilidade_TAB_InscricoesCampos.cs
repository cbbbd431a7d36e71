/*
 * Entity of a field registration: optional area and estimated production, required keys to a
 * company, a customer, the customer's registration and a product, each with navigation, and the
 * seed production items and visit reports that point at it. Because the four keys are plain ints,
 * a row needs all of them set.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_InscricoesCampos
	{
		/// <summary>
		/// Both child collections start as empty sets, so a new registration can collect reports
		/// and production items before it is saved.
		/// </summary>
		public rastreabilidade_TAB_InscricoesCampos()
		{
			this.TAB_ProducoesSementesItensInscricoesCampos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ProducoesSementesItensInscricoesCampos>();
			this.rastreabilidade_TAB_LaudosVisitas = new HashSet<rastreabilidade_TAB_LaudosVisitas>();
		}

		public int Cod { get; set; }
		public decimal? Area { get; set; }
		public decimal? ProducaoEstimada { get; set; }
		public int CodEmpresas { get; set; }
		public int CodClientes { get; set; }
		public int CodClientesInscricoes { get; set; }
		public int CodProdutos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ClientesInscricoes TAB_ClientesInscricoes { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_ProducoesSementesItensInscricoesCampos> TAB_ProducoesSementesItensInscricoesCampos { get; set; }
		public virtual ICollection<rastreabilidade_TAB_LaudosVisitas> rastreabilidade_TAB_LaudosVisitas { get; set; }
	}
}
