/*
 * Picks a generator by the remittance's layout: Cnab240 returns what CNAB240's Gerar produces, and
 * any other layout returns a new MV_Arquivo with nothing set.
 */
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.Remessa.BB.Layouts;

namespace Jalritor.Boleto.Pagamento.Remessa.BB
{
	internal class BB
	{
		internal MV_Arquivo GerarArquivo(MV_RemessaPagamento remessaPagamento)
		{
			switch (remessaPagamento.Layout)
			{
			case Layout.Cnab240:
				return new CNAB240(remessaPagamento).Gerar();
			default:
				return new MV_Arquivo();
			}
		}
	}
}
