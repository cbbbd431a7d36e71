/*
 * Password rule settings: the minimum total characters and the minimum counts of symbols,
 * uppercase and numeric characters, each a non-nullable int.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorSenhaUsuario
	{
		public int Cod { get; set; }
		public int QuantidadeMinimaCaracteres { get; set; }
		public int QuantidadeMinimaSimbolos { get; set; }
		public int QuantidadeMinimaCaracteresMaiusculos { get; set; }
		public int QuantidadeMinimaCaracteresNumericos { get; set; }
	}
}
