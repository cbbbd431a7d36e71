/*
 * Dispatches a remittance request to the layout generator named by its Layout and returns the
 * generated file.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Santander
{
    using Entidades;
    using Layouts;
    using Jalritor.Boleto.Cobranca.UtilBoleto;
    using Jalritor.Boleto.Entidades;

    public class Santander
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB240:
                    return new CNAB240(remessaBoleto).Gerar();
                default:
                    // Any layout other than CNAB240 returns an empty MV_Arquivo with nothing
                    // generated.
                    return new MV_Arquivo();
            };
        }
    }
}
