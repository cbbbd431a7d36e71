/*
 * Request model for a seed return note, made of codes, reseller CNPJ and hash, return date,
 * remark, and a list of cultivar items with lot and quantity.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model
{
    class NotaDevolucaoSementes
    {
        public NotaDevolucaoSementes()
        {
            // The item list starts empty, never null, so items can be added right after
            // construction.
            itens = new List<ItemDevolucaoSementes>();
        }

        public long codLancamentoUsuario { get; set; }
        public string cnpjRevenda { get; set; }
        public string hashRevenda { get; set; }
        public long codSaidaLancamentoUsuario { get; set; }
        public DateTime dataDevolucao { get; set; }
        public string observacao { get; set; }

        public List<ItemDevolucaoSementes> itens { get; set; }
    }

    class ItemDevolucaoSementes
    {
        public int codCultivar { get; set; }
        public string lote { get; set; }
        public int qntProduto { get; set; }
    }
}
