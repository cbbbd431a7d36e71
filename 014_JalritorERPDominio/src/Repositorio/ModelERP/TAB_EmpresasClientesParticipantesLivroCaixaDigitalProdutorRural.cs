/*
 * Entity Framework entity pairing a company with a client through non-nullable CodEmpresas and
 * CodClientes, plus a nullable participation percentage.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural
	{
		public int Cod { get; set; }
		/// <summary>
		/// Null here is not the same as 0.
		/// </summary>
		public decimal? PercentualParticipacao { get; set; }
		public int CodEmpresas { get; set; }
		public int CodClientes { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
	}
}
