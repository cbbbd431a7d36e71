/*
 * Chooses the remittance generator for the requested layout: a CNAB240 layout is passed to that
 * layout class's Gerar, and any other layout returns an empty MV_Arquivo.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.Remessa.ABCBrasil.Layouts;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.ABCBrasil
{
    public class ABCBrasil
    {
        public MV_Arquivo GerarArquivo(MV_RemessaBoleto remessaBoleto)
        {
            var layout = remessaBoleto.Layout;
            switch (layout)
            {
                case Layout.CNAB240:
                    return new Layouts.CNAB240(remessaBoleto).Gerar();
            }
            return new MV_Arquivo();
        }
    }
}
