/*
 * Holds one REINF event record: the company and contributor company, event type and id, batch and
 * file ids, period, user, the sent and returned XML with a hash, receipt, processing time, return
 * code and protocol, the registration numbers of the parties involved, an opening/closing
 * indicator, and an excluded event with its id. It has no behaviour, and Edit is a plain flag
 * whose meaning rests with the code that sets it.
 */
using System;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades
{
    public class Reinf
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodEmpresasContribuinte { get; set; }        
        public string Evento { get; set; }
        public string IDEvento { get; set; }
        public string IDLote { get; set; }
        public string Situacao { get; set; }
        public string IDArquivo { get; set; }
        public string PeriodoApuracao { get; set; }
        public int CodUsuarios { get; set; }
        public string XmlEnvio { get; set; }
        public string XmlRetorno { get; set; }
        public string Hash { get; set; }
        public string NumeroRecibo { get; set; }
        public DateTime? DataHoraProcesso { get; set; }
        /// <summary>
        /// Nullable, so a record can exist without a return code, unlike
        /// MV_ConsultaReinf.CodRetorno, which is a plain int.
        /// </summary>
        public int? CodRetorno { get; set; }
        public string NumeroProtocoloEntrada { get; set; }
        public string CNPJPrestador { get; set; }
        public string InscricaoTomador{ get; set; }
        public string InscricaoEstabelecimento { get; set; }
        public string InscricaoProdutor { get; set; }
        public string CNPJBeneficiarioPessoaJuridica { get; set; }
        public string CPFBeneficiarioPessoaFisica { get; set; }
        public byte IndicativoAberturaFechamentoR4000 { get; set; }
        public string EventoExcluido { get; set; }
        public string IDEventoExcluido { get; set; }                
    }
}
