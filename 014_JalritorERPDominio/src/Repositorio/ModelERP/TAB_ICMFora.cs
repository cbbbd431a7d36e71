/*
 * Holds the key and five nullable rate columns of one TAB_ICMFora row, alongside Estado,
 * EstadoOrigem, Regiao and ConveniadoSubstituicaoTributaria.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMFora
	{
		public int Cod { get; set; }
		public decimal? AlicotaDiferenciadaImportacao { get; set; }
		public decimal? AlicotaDiferenciadaImportacaoF { get; set; }
		public decimal? AlicotaInterna { get; set; }
		public decimal? AlicotaPessoaFisica { get; set; }
		public decimal? AlicotaPessoaJuridica { get; set; }
	}
}
