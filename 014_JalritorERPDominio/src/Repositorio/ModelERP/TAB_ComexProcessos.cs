// Entity class written from its map (TAB_ComexProcessosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_ComexProcessos
	{
		public decimal? FreteMaritimo { get; set; }
		public decimal? ValorDI { get; set; }
		public decimal? TaxaDI { get; set; }
		public decimal? ValorDA { get; set; }
		public decimal? Nacionalizacao { get; set; }
		public string Observacoes { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodComexPortosEmbarque { get; set; }
		public int? CodComexPortosChegada { get; set; }
		public int CodExportador { get; set; }
		public int CodImportador { get; set; }
		public int? CodComprador { get; set; }
		public int? CodAgente { get; set; }
		public int? CodArmador { get; set; }
		public int? CodNaturezaOperacao { get; set; }

		public virtual TAB_Clientes TAB_Clientes_CodAgente { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodArmador { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodComprador { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodExportador { get; set; }
		public virtual TAB_Clientes TAB_Clientes_CodImportador { get; set; }
		public virtual TAB_ComexPortos TAB_ComexPortos_Chegada { get; set; }
		public virtual TAB_ComexPortos TAB_ComexPortos_Embarque { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
	}
}
