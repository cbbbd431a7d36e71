// Columns of TAB_Reinf that the REINF rules (GravarReinf, ConsultarReinf, Reinf) and the Funrural/Senar
// report read and write; the map leaves them to EF's conventions (a column of the same name). Validar
// runs the rules' validation of the base class.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Reinf : EntidadeRN
    {
        public int CodEmpresasContribuinte { get; set; }
        public string Evento { get; set; }
        public string IDEvento { get; set; }
        public string IDLote { get; set; }
        public string IDArquivo { get; set; }
        public string PeriodoApuracao { get; set; }
        public int CodUsuarios { get; set; }
        public string Situacao { get; set; }
        public string XMLEnvio { get; set; }
        public string XMLRetorno { get; set; }
        public string Hash { get; set; }
        public string NumeroRecibo { get; set; }
        public DateTime? DataHoraProcesso { get; set; }
        public int? CodRetorno { get; set; }
        public string NumeroProtocoloEntrada { get; set; }
        public string ProtocoloEnvioLote { get; set; }
        public string CNPJPrestador { get; set; }
        public string InscricaoTomador { get; set; }
        public string InscricaoEstabelecimento { get; set; }
        public string InscricaoProdutor { get; set; }
        public string CNPJBeneficiarioPessoaJuridica { get; set; }
        public string CPFBeneficiarioPessoaFisica { get; set; }
        public byte IndicativoAberturaFechamentoR4000 { get; set; }
        public string EventoExcluido { get; set; }
        public string IDEventoExcluido { get; set; }

        /// <summary>
        /// Runs the entity's validation for the operation before the caller saves it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
