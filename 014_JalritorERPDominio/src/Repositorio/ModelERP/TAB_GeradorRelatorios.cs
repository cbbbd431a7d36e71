/*
 * Holds a user-defined report's settings and links. Its validation methods fill and check these
 * fields before each save, and on delete remove the rows in both collections.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GeradorRelatorios
	{
		public TAB_GeradorRelatorios()
		{
			// Both collections start empty, so a new report can take versions and links before it
			// is saved.
			this.TAB_GeradorRelatoriosVersoes = new HashSet<TAB_GeradorRelatoriosVersoes>();
			this.TAB_NaturezaOperacaoGeradorRelatorios = new HashSet<TAB_NaturezaOperacaoGeradorRelatorios>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// ValidarAoIncluir sets this to the session user's Cod, overwriting any value given.
		/// </summary>
		public int CodUsuarios { get; set; }
		public int CodMenuTipos { get; set; }
		/// <summary>
		/// AjustaCampos turns a value of 0 into null, so a missing submenu is stored as null.
		/// </summary>
		public int? CodMenuSubTipos { get; set; }
		public GeradorRelatoriosFinalidade? Finalidade { get; set; }
		public bool ImprimirFiltrosRelatorio { get; set; }
		public string Titulo { get; set; }
		public string Descricao { get; set; }
		public GeradorRelatoriosTelaMenu? TelaMenu { get; set; }
		public bool RelatorioPadrao { get; set; }
		/// <summary>
		/// PaginasPorFolha and QuantidadeDeVias must each be above 0; for example, 0 copies records
		/// a rule failure.
		/// </summary>
		public int PaginasPorFolha { get; set; }
		public int QuantidadeDeVias { get; set; }
		public bool GerarUmCodigoPorDocumento { get; set; }
		public Jalritor.Util.ModoImpressao? FormatoPadrao { get; set; }

		public virtual TAB_MenuSubTipo TAB_MenuSubTipo { get; set; }
		public virtual TAB_MenuTipo TAB_MenuTipo { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_GeradorRelatoriosVersoes> TAB_GeradorRelatoriosVersoes { get; set; }
		public virtual ICollection<TAB_NaturezaOperacaoGeradorRelatorios> TAB_NaturezaOperacaoGeradorRelatorios { get; set; }
	}
}
