/*
 * Request models for SISDEV exit notes, built the same way as the entry models. NotaSaida creates
 * an agrochemical note and a seed note up front, and each note starts with an empty item list.
 * Agrochemical items carry codProduto, lot, nrArt, nrReceita and a package count; seed items carry
 * cultivar, lot and quantity.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model
{
    class NotaSaida
    {
        public NotaSaida()
        {
            notaAgrotoxicos = new NotaSaidaAgrotoxicos();
            notaSementes = new NotaSaidaSementes();
        }

        public NotaSaidaAgrotoxicos notaAgrotoxicos { get; set; }
        public NotaSaidaSementes notaSementes { get; set; }


    }
    class NotaSaidaAgrotoxicos
    {
        public NotaSaidaAgrotoxicos()
        {
            // Starts empty, never null, after construction.
            itens = new List<ItemSaida>();
        }

        public long codLancamentoUsuario { get; set; }
        public string cnpjRevenda { get; set; }
        public string hashRevenda { get; set; }
        public long nrNf { get; set; }
        public string serieNf { get; set; }
        /// <summary>
        /// Date names do not match the seed note (dataNf here, dtNf there). Keep each one as
        /// written, since a name-based serializer emits the property name.
        /// </summary>
        public DateTime dataNf { get; set; }
        /// <summary>
        /// The three destination flags are independent booleans, each false unless set.
        /// </summary>
        public bool destinoForaMT { get; set; }
        public bool destinoRevenda { get; set; }
        public bool destinoArmazenador { get; set; }
        public string cnpjUre { get; set; }
        public string cpfCnpjDestino { get; set; }
        public string nomeDestino { get; set; }
        public int codMunicipio { get; set; }
        /// <summary>
        /// codMunicipio and codPropriedade are ints that stay 0 when not set.
        /// </summary>
        public int codPropriedade { get; set; }
        public string observacao { get; set; }

        public List<ItemSaida> itens { get; set; }
    }

    class ItemSaida
    {
        public int codProduto { get; set; }
        public string lote { get; set; }
        public string nrArt { get; set; }
        public string nrReceita { get; set; }
        /// <summary>
        /// Agrochemical exit items count packages in qntEmbalagem, while entry items use
        /// qntProduto.
        /// </summary>
        public int qntEmbalagem { get; set; }
    }

    class NotaSaidaSementes
    {
        public NotaSaidaSementes()
        {
            // Starts empty, never null, after construction.
            itens = new List<ItemSaidaSementes>();
        }

        public long codLancamentoUsuario { get; set; }
        public string cnpjRevenda { get; set; }
        public string hashRevenda { get; set; }
        public bool destinoArmazenador { get; set; }
        public long nrNf { get; set; }
        public string serieNf { get; set; }
        public DateTime dtNf { get; set; }
        public bool destinoRevenda { get; set; }
        public int codTipoProduto { get; set; }
        public string renasemDestino { get; set; }
        public string cpfCnpjDestino { get; set; }
        public string nomeDestino { get; set; }
        public int codMunicipioDestino { get; set; }

        public List<ItemSaidaSementes> itens { get; set; }
    }

    class ItemSaidaSementes
    {
        public int codCultivar { get; set; }
        public string lote { get; set; }
        public int qntProduto { get; set; }
    }

}
