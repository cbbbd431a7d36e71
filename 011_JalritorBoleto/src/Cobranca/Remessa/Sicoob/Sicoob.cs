/*
 * Routes a remittance to the Sicoob CNAB 240 or CNAB 400 builder by its Layout and returns the
 * built file.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Sicoob
{
    using Entidades;
    using Jalritor.Boleto.Entidades;
    using Jalritor.Boleto.Cobranca.Remessa.Sicoob.Layouts;

    public class Sicoob
    {
        #region Metodos

        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            switch (remessaBoleto.Layout)
            {
                case Layout.CNAB_240:

                    var cnab240 = new CNAB240(remessaBoleto);
                    return cnab240.Gerar();
                    
                case Layout.CNAB_400:

                    var cnab400 = new CNAB400(remessaBoleto);
                    return cnab400.Gerar();
            }

            // Any other Layout returns an empty MV_Arquivo without error.
            return new MV_Arquivo();
        }
        #endregion
    }
}
