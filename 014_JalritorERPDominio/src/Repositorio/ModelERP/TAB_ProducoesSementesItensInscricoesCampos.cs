/*
 * Entity Framework row pairing one TAB_ProducoesSementesItens with one
 * rastreabilidade_TAB_InscricoesCampos from the traceability model; both int codes are
 * non-nullable, so a new instance holds 0 until set.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementesItensInscricoesCampos
	{
		public int Cod { get; set; }
		public int CodProducoesSementesItens { get; set; }
		public int CodInscricoesCampos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade.rastreabilidade_TAB_InscricoesCampos TAB_InscricoesCampos { get; set; }
		public virtual TAB_ProducoesSementesItens TAB_ProducoesSementesItens { get; set; }
	}
}
