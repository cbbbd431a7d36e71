/*
 * An employee entry: a description with its IntegracaoID, both strings.
 */
using System;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Funcionarios
    {
        public String Descricao { get; set; }
        public String IntegracaoID { get; set; }

    }
}
