/*
 * Routes a remittance to the Banco do Nordeste layout generator chosen by its Layout value.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.BancoNordeste.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BancoNordeste
{
    public class BancoNordeste
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaBoleto).Gerar();
            }

            // Any layout other than CNAB240 yields an empty file instead of an error.
            return new MV_Arquivo();
        }
    }
}
