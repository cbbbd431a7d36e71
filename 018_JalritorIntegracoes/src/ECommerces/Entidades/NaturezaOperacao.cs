/*
 * An operation nature entry: a description with its IntegracaoID.
 */
using System;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class NaturezaOperacao
    {
        public String Descricao { get; set; }
        public String IntegracaoID { get; set; }

    }
}
