/*
 * A price table entry: its description and IntegracaoID, both strings.
 */
using Newtonsoft.Json;
using System;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class TabelaPreco
    {
        //Tabela de Preco
        public String Descricao { get; set; }
        public String IntegracaoID { get; set; }

    }
}
