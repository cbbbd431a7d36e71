/*
 * Request body for inclusion, filled by MontaJsonCadastro and serialized as-is. It holds the
 * prescription header, the application address and one diagnostic entry per merged product.
 */
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Receitas.Model
{
    class ReceitaIncluir
    {
        /// <summary>
        /// The list is created here so that MontaJsonCadastro can add to it directly; with no
        /// diagnostics it serializes as an empty list.
        /// </summary>
        public ReceitaIncluir()
        {
            listaDiagnosticos = new List<Listadiagnostico>();
        }

        public string nrArtTrt { get; set; }
        public string nrReceituario { get; set; }
        public DateTime dtEmissao { get; set; }
        public string nrDocumentoProdutor { get; set; }
        public string nmProdutor { get; set; }
        public string nmPropriedade { get; set; }
        public int cdMunicipioIbge { get; set; }
        public string cdNomeComumEspecieVegetal { get; set; }
        /// <summary>
        /// Filled from the prescription's application-site locality code and postal code.
        /// </summary>
        public Endereco endereco { get; set; }
        public List<Listadiagnostico> listaDiagnosticos { get; set; }
    }

    class Endereco
    {
        public int cdLocalidade { get; set; }
        public string nrCepLogradouro { get; set; }
    }
    class Listadiagnostico
    {
        public int cdAgrotoxico { get; set; }
        public string cdPraga { get; set; }
        public int cdUnidadeMedidaAdquirida { get; set; }
        public int cdUnidadeMedidaArea { get; set; }
        public int cdUnidadeMedidaDosagem { get; set; }
        /// <summary>
        /// qtAdquirida and qtArea hold values summed across all diagnostic rows for the same
        /// product, while qtDosagem comes from the first row only.
        /// </summary>
        public decimal qtAdquirida { get; set; }
        public decimal qtArea { get; set; }
        public decimal qtDosagem { get; set; }
        public string nrIntervalo { get; set; }
        public string dsDiagnostico { get; set; }
        public string dsModalidadeEpoca { get; set; }
        public string dsPrecaucao { get; set; }
        public string dsOrientacao { get; set; }
        public string dsEPI { get; set; }
    }
}
