using System;
using System.Collections.Generic;
using Jalritor.EFDReinf.UtilReinf;

namespace Jalritor.EFDReinf.Entidade
{
    /// <summary>
    /// One EFD-Reinf send as the ERP fills it: the taxpayer (Contribuinte_), the event header
    /// (Evento_), the establishment of the R-2010/R-2020/R-4010/R-4020 events, the lists and event
    /// records each event class reads, and the lot's files and answer.
    /// </summary>
    public class Reinf : IEntidade
    {
        /// <summary>Root folder of the saved XML (see Patch_Arquivos); empty uses the web application's folder.</summary>
        public string Path_Salvar { get; set; } = string.Empty;
        /// <summary>Start of the period, which also names the month's folder.</summary>
        public DateTime DataInicial { get; set; }
        public string IdLote { get; set; }
        public string IdArquivo { get; set; }
        /// <summary>"1" the SOAP layout (v1.05.01), "2" the asynchronous REST layout (v2.01.02).</summary>
        public string VersaoLeiaute { get; set; } = "2";

        #region Evento
        /// <summary>1 produção, 2 produção restrita.</summary>
        public int Evento_tipoAmbiente { get; set; }
        public int Evento_processoEmissao { get; set; } = 1;
        public string Evento_versaoProcesso { get; set; }
        /// <summary>Period as yyyy-MM.</summary>
        public string Evento_periodoApuracao { get; set; }
        public IndicadorRetificacao Evento_indicativoRetificacao { get; set; } = IndicadorRetificacao.Inclusao;
        public string Evento_ReciboRetificacao { get; set; }
        public string RetificaoeSocial1250 { get; set; }
        #endregion

        #region Contribuinte e estabelecimentos
        /// <summary>1 CNPJ, 2 CPF.</summary>
        public int Contribuinte_tipoInscricao { get; set; }
        public string Contribuinte_nrInscricao { get; set; }
        public int Contribuinte_CodEmpresas { get; set; }

        public int Tomador_tipoInscricaoEstabelecimento { get; set; }
        public string Tomador_nrInscricaoEstabelecimento { get; set; }
        public int Tomador_indicadorObra { get; set; }

        public string Prestador_tipoInscricaoEstabelecimento { get; set; }
        public string Prestador_nrInscricaoEstabelecimento { get; set; }

        public string BeneficiarioPF_tipoInscricaoEstabelecimento { get; set; }
        public string BeneficiarioPF_nrInscricaoEstabelecimento { get; set; }
        public string BeneficiarioPJ_tipoInscricaoEstabelecimento { get; set; }
        public string BeneficiarioPJ_nrInscricaoEstabelecimento { get; set; }
        #endregion

        #region Eventos
        public List<CadastroContribuinte> ListaContribuinte { get; set; } = new List<CadastroContribuinte>();
        public List<Tomadores> ListaTomadores { get; set; } = new List<Tomadores>();
        public List<Prestadores> ListaPrestadores { get; set; } = new List<Prestadores>();
        public List<BeneficiarioPessoaFisica> ListaPagamentoBeneficiarioPessoaFisicas { get; set; } = new List<BeneficiarioPessoaFisica>();
        public List<BeneficiarioPessoaJuridica> ListaPagamentoBeneficiarioPessoaJuridicas { get; set; } = new List<BeneficiarioPessoaJuridica>();
        public List<AdquirenteAquisicaoProdutoRural> ListaAdquirenteAquisicaoProdutoRural { get; set; } = new List<AdquirenteAquisicaoProdutoRural>();

        public AberturaPeriodo evtAbertura { get; set; }
        public FechamentoPeriodo evtFechamento { get; set; }
        public AberturaFechamento4000 evtAberturaFechamento4000 { get; set; }
        public ExclusaoEvento evtExclusao { get; set; }
        public ConsultaFechamentoPeriodo evtConsultaFechamento { get; set; }
        public ComercializacaoProdutorRural evtComercializacaoProdutorRural { get; set; }
        #endregion

        #region Retorno
        public string Motivo { get; set; }
        public string ProtocoloEnvioLote { get; set; }
        public string XmlEnvio { get; set; }
        public string XmlRetEnvio { get; set; }
        #endregion
    }

    /// <summary>What the service answered for one event.</summary>
    public class Retornos : IEntidade
    {
        public string tpEv { get; set; }
        public int codRetorno { get; set; }
        public string nrProtEnt { get; set; }
        public string nrRecArqBase { get; set; }
        public DateTime dhProcess { get; set; }
        public string hash { get; set; }
        public string XmlEnvio { get; set; }
        public string XmlRetEnvio { get; set; }
    }

    /// <summary>The software house that makes the sending program (R-1000 softHouse group).</summary>
    public class SoftwareHouse : IEntidade
    {
        public string CNPJ { get; set; }
        public string Razao { get; set; }
        public string Contato { get; set; }
        public string Telefone { get; set; }
        public string Email { get; set; }
    }
}
