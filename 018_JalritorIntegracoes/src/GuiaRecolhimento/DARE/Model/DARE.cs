using System;


namespace Jalritor.Integracoes.GuiaRecolhimento.DARE.Model
{
    public class DARE
    {

        public string cnpj { get; set; }
        public string cpf { get; set; }
        public string cidade { get; set; }
        public string codigoBarra44 { get; set; }
        public string codigoBarra48 { get; set; }
        public DateTime dataVencimento { get; set; }
        public byte[] documentoImpressao { get; set; }
        public string endereco { get; set; }
        /// <summary>
        /// Decides the success branch in EnviarDARE; requests send it with estaOk true.
        /// </summary>
        public Erro erro { get; set; }
        public bool gerarPDF { get; set; }
        public string numeroControleDarePrincipal { get; set; }
        public string observacaoDareAvulso { get; set; }
        public string pixCopiaCola { get; set; }
        public string razaoSocial { get; set; }
        public Receita receita { get; set; }
        public string referencia { get; set; }
        public string telefone { get; set; }
        public string uf { get; set; }
        public decimal valor { get; set; }
        public decimal valorJuros { get; set; }
        public decimal valorMulta { get; set; }
        public decimal valorTotal { get; set; }
        public string linha06 { get; set; }
        public string linha08 { get; set; }
        public bool possuiLinha06DARE { get; set; }
        public bool possuiLinha08DARE { get; set; }
        public string cpr { get; set; }

        /// <summary>
        /// 0 - Processamento por processo, 1- Processamento por Lote
        /// </summary>
        public int funcionalidadeOrigem { get; set; }

    }
}
