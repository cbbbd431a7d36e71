/*
 * Event arguments that pass a rule code and sale item codes to a handler, which returns a sold
 * quantity in QuantidadeVendida.
 */
using System;
using System.Collections.Generic;

namespace Evvavex.RegrasPromocoes.Util
{
    //Argumentos enviados pelo evento BuscaQuantidadeVendida
    public class BuscaQuantidadeVendidaEventArgs : EventArgs
    {
        public int CodRegrasPromocoes;
        public int QuantidadeVendida;
        public List<int> CodItensVenda;

        public BuscaQuantidadeVendidaEventArgs(int codRegrasPromocoes, List<int> codItensVenda)
        {
            CodRegrasPromocoes = codRegrasPromocoes;
            QuantidadeVendida = 0;
            // The list is stored by reference, not copied, so changes made by either side show in
            // both.
            CodItensVenda = codItensVenda;
        }
    }    
}
