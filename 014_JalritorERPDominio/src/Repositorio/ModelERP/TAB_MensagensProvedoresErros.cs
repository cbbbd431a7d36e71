/*
 * Entity row of a single error entry: a Descricao and a required Data.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_MensagensProvedoresErros
	{
		public int Cod { get; set; }
		public string Descricao { get; set; }
		public DateTime Data { get; set; }
	}
}
