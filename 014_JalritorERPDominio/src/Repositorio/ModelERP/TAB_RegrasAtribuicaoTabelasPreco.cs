/*
 * Maps a rule for assigning price tables: a description, a person type and six child collections.
 * The children narrow the rule by fiscal activity, client category, individual client, price type,
 * client situation and state, and each child row points back through
 * CodRegrasAtribuicaoTabelasPreco. Validar copies the operation kind and database context into
 * fields inherited from EntidadeRN, then runs the base class's parameterless Validar so the rule
 * is checked before a save.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasAtribuicaoTabelasPreco : EntidadeRN
	{
		public TAB_RegrasAtribuicaoTabelasPreco()
		{
			// All six collections start empty, so children can be added to an unsaved rule and
			// code that enumerates them never meets null.
			this.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal>();
			this.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente>();
			this.TAB_RegrasAtribuicaoTabelasPrecoClientes = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoClientes>();
			this.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos>();
			this.TAB_RegrasAtribuicaoTabelasPrecoSituacao = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoSituacao>();
			this.TAB_RegrasAtribuicaoTabelasPrecoUF = new HashSet<TAB_RegrasAtribuicaoTabelasPrecoUF>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		public int TipoPessoa { get; set; }

		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal> TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente> TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoClientes> TAB_RegrasAtribuicaoTabelasPrecoClientes { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos> TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoSituacao> TAB_RegrasAtribuicaoTabelasPrecoSituacao { get; set; }
		public virtual ICollection<TAB_RegrasAtribuicaoTabelasPrecoUF> TAB_RegrasAtribuicaoTabelasPrecoUF { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Both fields are set before the call because the parameterless Validar takes no
			// arguments and can see this call's kind and context only through them.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
