/*
 * Reply status: estaOk picks the branch, and mensagens builds Motivo on failure.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.GuiaRecolhimento.DARE.Model
{
    public class Erro
	{
		public bool estaOk { get; set; }
		public  List<string> mensagens { get; set; }
	}
}
