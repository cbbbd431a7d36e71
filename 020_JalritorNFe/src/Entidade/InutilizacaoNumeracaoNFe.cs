using Jalritor.NF_e;

namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Esta entidade serve para capturar os dados da inutilização de numeração da NFE
    /// Esta opção só ocorre quando é pulado um número da NFE em uma operação de emissão de NFE
    /// e não é possível cancelar a mesma.
    /// </summary>
    public class InutilizacaoNumeracaoNFe
    {
        /// <summary>
        /// Ano, NumInicial and NumFinal are ints, so any zero-padding comes from whoever formats
        /// them. Modelo and Serie are strings and keep whatever padding they are given.
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Código a UF de Origem
        /// </summary>
        public int CodUf { get; set; }

        /// <summary>
        /// Ano de Inutilização dos Números da NFE (4 dígitos)
        /// </summary>
        public int Ano { get; set; }

        public string Cnpj { get; set; }

        /// <summary>
        /// Modelo da NFE
        /// </summary>
        public string Modelo { get; set; }
        /// <summary>
        /// Número Inicial da NFE
        /// </summary>
        public int NumInicial { get; set; }

        /// <summary>
        /// Número Final da NFE
        /// </summary>
        public int NumFinal { get; set; }

        /// <summary>
        /// Série da NFE
        /// </summary>
        public string Serie { get; set; }

        /// <summary>
        /// Ambiente da Emissao da NFE
        /// </summary>
        public int Ambiente { get; set; }

        /// <summary>
        /// Justificativa da Inutilização da NFE
        /// </summary>
        public string Justificativa { get; set; }

        public string TagId { get; set; }

        public bool TransmitirNFe4_00 { get; set; }

        public string Path_Salvar { get; set; }

        /// <summary>
        /// nProt, dhRecbto, cStat and xMotivo are strings. Here cStat is text, while
        /// CadastroContribuinte.cStatus is an int, so compare it as text.
        /// </summary>
        public string nProt { get; set; }

        public string dhRecbto { get; set; }

        public string cStat { get; set; }

        public string xMotivo { get; set; }
    }
}
