/*
 * Label layout entity: label height and width, margins, spacing and sheet size as nullable
 * decimals, an optional TAB_ObjetosConfiguracao link, and the layout's element rows, a set the
 * constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EtiquetasLayouts
	{
		public TAB_EtiquetasLayouts()
		{
			this.TAB_EtiquetasLayoutsConfiguracoes = new HashSet<TAB_EtiquetasLayoutsConfiguracoes>();
		}

		public int Cod { get; set; }
		public decimal? Altura { get; set; }
		public decimal? Largura { get; set; }
		public decimal? MargemBase { get; set; }
		public decimal? MargemEsquerda { get; set; }
		public decimal? EspacamentoHorizontal { get; set; }
		public decimal? EspacamentoVertical { get; set; }
		public decimal? FolhaLargura { get; set; }
		public decimal? FolhaAltura { get; set; }
		/// <summary>
		/// Nullable, so a layout may have no configuration object; then the TAB_ObjetosConfiguracao
		/// navigation stays null too.
		/// </summary>
		public int? CodObjetosConfiguracao { get; set; }

		public virtual TAB_ObjetosConfiguracao TAB_ObjetosConfiguracao { get; set; }
		public virtual ICollection<TAB_EtiquetasLayoutsConfiguracoes> TAB_EtiquetasLayoutsConfiguracoes { get; set; }
	}
}
