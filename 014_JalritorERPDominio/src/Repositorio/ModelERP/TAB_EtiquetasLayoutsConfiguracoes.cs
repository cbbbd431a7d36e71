/*
 * Element placed on a label layout: its vertical and horizontal position and its image and line
 * sizes as nullable decimals, plus up to three optional references, to a bar code configuration, a
 * checklist object and a field object, each a nullable key with its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EtiquetasLayoutsConfiguracoes
	{
		public int Cod { get; set; }
		public decimal? PosicaoVertical { get; set; }
		public decimal? PosicaoHorizontal { get; set; }
		public decimal? ImagemAltura { get; set; }
		public decimal? ImagemLargura { get; set; }
		public decimal? LinhaAltura { get; set; }
		public decimal? LinhaLargura { get; set; }
		/// <summary>
		/// Required key, so each element belongs to exactly one TAB_EtiquetasLayouts row, whose
		/// collection lists it.
		/// </summary>
		public int CodEtiquetasLayouts { get; set; }
		public int? CodConfiguradorCodigoBarrasEtiquetas { get; set; }
		public int? CodObjetosConfiguracaoCheckList { get; set; }
		public int? CodObjetosConfiguracaoCampos { get; set; }

		public virtual TAB_ConfiguradorCodigoBarrasEtiquetas TAB_ConfiguradorCodigoBarrasEtiquetas { get; set; }
		public virtual TAB_EtiquetasLayouts TAB_EtiquetasLayouts { get; set; }
		public virtual TAB_ObjetosConfiguracaoCampos TAB_ObjetosConfiguracaoCampos { get; set; }
		public virtual TAB_ObjetosConfiguracaoCheckList TAB_ObjetosConfiguracaoCheckList { get; set; }
	}
}
