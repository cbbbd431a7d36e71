/*
 * Event arguments through which the BuscaProdutosGrupos event returns groups to the caller.
 */
using System.Collections.Generic;
using System;
using Evvavex.RegrasPromocoes.Entidades;

namespace Evvavex.RegrasPromocoes.Util
{
    //Argumentos para retornar os grupos no evento BuscaProdutosGrupos
    public class BuscaProdutosGruposEventArgs : EventArgs
    {
        public List<ProdutosGrupos> ProdutosGrupos;

        public BuscaProdutosGruposEventArgs()
        {
            // The list starts empty, so handlers can add to it without first checking for null.
            ProdutosGrupos = new List<ProdutosGrupos>();
        }
    }
}
