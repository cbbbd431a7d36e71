// Entity class written from its map (TAB_ICMGuiasMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMGuias
	{
		public TAB_ICMGuias()
		{
			this.TAB_ICMGuiasDocumentos = new HashSet<TAB_ICMGuiasDocumentos>();
		}

		public decimal? ValorAjuste { get; set; }
		public string CodigoAjuste { get; set; }
		public string DescricaoComplementar { get; set; }
		public string DescricaoComplementar2 { get; set; }
		public string NumeroProcesso { get; set; }
		public string NumeroDocumentoArrecadacao { get; set; }
		public string DescricaoResumoProcesso { get; set; }
		public int? CodEmpresas { get; set; }
		public int Cod { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_ICMGuiasDocumentos> TAB_ICMGuiasDocumentos { get; set; }
	}
}
