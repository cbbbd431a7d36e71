/*
 * Routes a Pine remittance request by its Layout to a file generator; only CNAB 400 is handled.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using Layouts = Jalritor.Boleto.Cobranca.Remessa.Pine.Layouts;

namespace Jalritor.Boleto.Cobranca.Remessa.Pine
{
    public class Pine
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_400:
                    return new Layouts.CNAB400(remessaBoleto).Gerar();
                default:
                    // Any other layout gets a fresh MV_Arquivo rather than an exception.
                    return new MV_Arquivo();
            }
        }
    }
}
