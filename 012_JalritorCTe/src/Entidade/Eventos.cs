using System;
using System.Collections.Generic;

namespace Jalritor.CT_e.Entidade
{
    /// <summary>The taker's "prestação do serviço em desacordo" event (tpEvento 610110) over a CT-e.</summary>
    public class CTeManifestarDesacordo : IEntidade
    {
        public string Id { get; set; }
        public string Ide_ChaveAcessoCTe { get; set; }
        public int Ide_CodUFEmitente { get; set; }
        public int Ide_Ambiente { get; set; }
        public string Emit_CNPJ { get; set; }
        public string NumeroSequenciaEvento { get; set; } = "1";
        public string FusoHorario { get; set; } = "-03:00";

        public int Situacao { get; set; }
        public string cStat { get; set; }
        /// <summary>The service's answer; ManifestarPrestacaoServicoDesacordo sets it first to its motivo, sent as the observation (xObs).</summary>
        public string Motivo { get; set; }
        public string Protocolo { get; set; }
        public string DataHoraAutorizacao { get; set; }
        public string XmlEnvio { get; set; }
        public string XmlRetConsulta { get; set; }
    }

    /// <summary>Request to void a range of CT-e numbers.</summary>
    public class InutilizacaoNumeracaoCTe : IEntidade
    {
        public int Ambiente { get; set; }
        public int CodUf { get; set; }
    }

    /// <summary>Query of the documents addressed to the company (CT-e DistDFe) and what it brought.</summary>
    public class DownloadDocFiscais : IEntidade
    {
        public int Ambiente { get; set; }
        public int CodUF { get; set; }
        public string CNPJ { get; set; }
        /// <summary>True asks for the one document of <see cref="NSU"/>; false for the ones after it.</summary>
        public bool NSUUnico { get; set; }
        public string NSU { get; set; } = "0";
        public string UltimoNSURegistrado { get; set; }
        public string UltimoNSUConsulta { get; set; }
        public string cStat { get; set; }
        public string Motivo { get; set; }
        public List<DownloadDocFiscaisItens> ListaItens { get; set; } = new List<DownloadDocFiscaisItens>();
        /// <summary>Keys of the CT-e whose cancellation events came in the query.</summary>
        public List<string> ListaCTesCancelados { get; set; } = new List<string>();
    }

    public class DownloadDocFiscaisItens : IEntidade
    {
        public string NSU { get; set; }
        public string ChaveCTeId { get; set; }
        public int NumeroCTe { get; set; }
        public DateTime DataHoraEmissao { get; set; }
        public string Emit_CNPJCPF { get; set; }
        public string Emit_NomeRazaoSocial { get; set; }
        public string Rem_NomeRazaoSocial { get; set; }
        public string Dest_NomeRazaoSocial { get; set; }
        public decimal ValorPrestacao { get; set; }
        public string Emit_UF { get; set; }
        public List<string> Chaves { get; set; } = new List<string>();
    }
}
