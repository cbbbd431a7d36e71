/*
 * Lookup row for a fiscal activity. Customers reference it through CodClientesAtividadeFiscal, and
 * TAB_RegrasICMS, TAB_RegrasPisCofins and TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal rows
 * reference it too. The ConsumidorFinal flag is declared in another partial declaration.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesAtividadeFiscal
	{
		/// <summary>
		/// All four sets start empty, so customers or rules can be attached before saving.
		/// </summary>
		public TAB_ClientesAtividadeFiscal()
		{
			this.TAB_Clientes = new HashSet<TAB_Clientes>();
			this.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal>();
			this.TAB_RegrasICMS = new HashSet<TAB_RegrasICMS>();
			this.TAB_RegrasPisCofins = new HashSet<TAB_RegrasPisCofins>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }

		public virtual ICollection<TAB_Clientes> TAB_Clientes { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal> TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal { get; set; }
		public virtual ICollection<TAB_RegrasICMS> TAB_RegrasICMS { get; set; }
		public virtual ICollection<TAB_RegrasPisCofins> TAB_RegrasPisCofins { get; set; }
	}
}
