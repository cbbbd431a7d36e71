/*
 * Holds the parameters and results of a document query: environment, state code, CNPJ, the NSU
 * position, the list of returned items, and file, error and status fields. DistribuicaoDFeItens
 * describes one returned document, with its XML.
 */
using Jalritor.NF_e;
using Jalritor.Util;
using System.Collections.Generic;

namespace Jalritor.NF_e.Entidade
{
    public class DistribuicaoDFe : IEntidade
    {
        private string _NSU;

        /// <summary>
        /// ListaItens is created here so callers can add items without a null check. Its public
        /// setter can still replace it with null.
        /// </summary>
        public DistribuicaoDFe()
        {
            ListaItens = new List<DistribuicaoDFeItens>();
        }

        public int Ambiente { get; set; }

        public int CodUF { get; set; }

        public string CNPJ { get; set; }

        public string NSU
        {
            get
            {
                return _NSU;
            }

            set
            {
                // A value whose Int() result is negative is stored as "0". Any other value is kept
                // as given, so "000123" keeps its leading zeros.
                if (value.Int() < 0)
                    _NSU = "0";
                else
                    _NSU = value;
            }
        }

        public bool NSUUnico { get; set; }

        public string UltimoNSU { get; set; }

        public string MaximoNSU { get; set; }

        public string chaveNFDownload { get; set; }
        
        public List<DistribuicaoDFeItens> ListaItens { get; set; }

        public string Path_Salvar { get; set; }

        public string CaminhoArquivo { get; set; }

        public string MsgErro { get; set; }

        public string CStat { get; set; }

        /// <summary>
        /// Being nullable, an unset value (null) differs from an explicit false.
        /// </summary>
        public bool? SalvarXMLsConsulta { get; set; }
    }
    
    public class DistribuicaoDFeItens
    {
        public int NumeroNFe { get; set; }
        public string ChaveNFeId { get; set; }
        public string Emit_CNPJCPF { get; set; }
        public string Emit_NomeRazaoSocial { get; set; }
        public string DataHoraEmissao { get; set; }
        public int TipoEmissao { get; set; }
        public decimal ValorTotal { get; set; }
        public Situacao_NFE Situacao { get; set; }
        public string NSU { get; set; }
        public string XMLNFe { get; set; }
    }



}
