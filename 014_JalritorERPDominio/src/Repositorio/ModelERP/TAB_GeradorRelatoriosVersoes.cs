/*
 * Holds one version of a user-defined report with its text and its filter, SQL and file rows.
 * AjustaCampos and ValidarCampos prepare and check it before each save.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GeradorRelatoriosVersoes
	{
		public TAB_GeradorRelatoriosVersoes()
		{
			this.TAB_FiltrosParametrosPersonalizados = new HashSet<TAB_FiltrosParametrosPersonalizados>();
			this.TAB_GeradorRelatoriosArquivos = new HashSet<TAB_GeradorRelatoriosArquivos>();
			this.TAB_GeradorRelatoriosSQLs = new HashSet<TAB_GeradorRelatoriosSQLs>();
		}

		public int Cod { get; set; }
		public int CodUsuariosCriacao { get; set; }
		/// <summary>
		/// AjustaCampos stores 0 as null, which leaves the version outside any report.
		/// </summary>
		public int? CodGeradorRelatorios { get; set; }
		/// <summary>
		/// A Status whose value is 0 is replaced by Edicao before saving.
		/// </summary>
		public StatusVersaoGeradorRelatorios Status { get; set; }
		/// <summary>
		/// Must be above 0, and CodUsuariosCriacao must be nonzero, or validation records a rule
		/// failure.
		/// </summary>
		public int Versao { get; set; }
		public string Texto { get; set; }
		public DateTime DataCriacao { get; set; }

		public virtual TAB_GeradorRelatorios TAB_GeradorRelatorios { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_FiltrosParametrosPersonalizados> TAB_FiltrosParametrosPersonalizados { get; set; }
		public virtual ICollection<TAB_GeradorRelatoriosArquivos> TAB_GeradorRelatoriosArquivos { get; set; }
		public virtual ICollection<TAB_GeradorRelatoriosSQLs> TAB_GeradorRelatoriosSQLs { get; set; }
	}
}
