/*
 * Request models for SISDEV entry notes. NotaEntrada pairs an agrochemical note with a seed note
 * and creates both in its constructor, so neither starts null. The agrochemical note lists
 * products by codProduto with lot and quantity. The seed note lists cultivars with category,
 * nrDarIndea, nrDarFase, lot and quantity, and adds renasemFornecedor and codMunicipioFornecedor
 * for the supplier.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model
{
    class NotaEntrada
    {
        public NotaEntrada()
        {
            notaAgrotoxicos = new NotaEntradaAgrotoxicos();
            notaSementes = new NotaEntradaSementes();
        }

        public NotaEntradaAgrotoxicos notaAgrotoxicos { get; set; }
        public NotaEntradaSementes notaSementes { get; set; }

    }
    class NotaEntradaAgrotoxicos
    {
        public NotaEntradaAgrotoxicos()
        {
            // Starts empty so items can be added without a null check.
            itens = new List<ItemEntrada>();
        }

        public long codLancamentoUsuario { get; set; }
        public string cnpjRevenda { get; set; }
        public string hashRevenda { get; set; }
        public bool origemArmazenador { get; set; }
        public bool importacao { get; set; }
        public long nrNf { get; set; }
        public string serieNf { get; set; }
        public DateTime dtNf { get; set; }
        /// <summary>
        /// Date names differ between the two notes: dtEntrada here, dataEntrada in the seed note.
        /// Renaming either changes the name any name-based serializer writes.
        /// </summary>
        public DateTime dtEntrada { get; set; }
        public string observacao { get; set; }
        public string cnpjFornecedor { get; set; }
        public string nomeFornecedor { get; set; }

        public List<ItemEntrada> itens { get; set; }
    }

    class ItemEntrada
    {
        public int codProduto { get; set; }
        public string lote { get; set; }
        /// <summary>
        /// Quantities are ints, so fractional amounts cannot be carried.
        /// </summary>
        public int qntProduto { get; set; }
    }

    class NotaEntradaSementes
    {
        public NotaEntradaSementes()
        {
            // Starts empty so items can be added without a null check.
            itens = new List<ItemEntradaSementes>();
        }

        public long codLancamentoUsuario { get; set; }
        public string cnpjRevenda { get; set; }
        public string hashRevenda { get; set; }
        public bool origemArmazenador { get; set; }
        public string cnpjFornecedor { get; set; }
        public long nrNf { get; set; }
        public string serieNf { get; set; }
        public DateTime dtNf { get; set; }
        public DateTime dataEntrada { get; set; }
        public int codTipoProduto { get; set; }
        public string renasemFornecedor { get; set; }
        public string nomeFornecedor { get; set; }
        /// <summary>
        /// An unset municipality code stays 0, like every int property here.
        /// </summary>
        public int codMunicipioFornecedor { get; set; }

        public List<ItemEntradaSementes> itens { get; set; }
    }

    class ItemEntradaSementes
    {
        public int codCultivar { get; set; }
        public int codCategoriaSementes { get; set; }
        public string nrDarIndea { get; set; }
        public string nrDarFase { get; set; }
        public string lote { get; set; }
        public int qntProduto { get; set; }
    }
}
