/*
 * Plain data holder for one ECF record: Cod, company and version codes, serial and ECF numbers,
 * two flags, and several nullable dates plus one installation time.
 */
using Newtonsoft.Json;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Entidades
{
    public class MV_ECF
    {
        /// <summary>
        /// Newtonsoft.Json skips this property both when writing and when reading JSON, so after
        /// deserialization it stays false.
        /// </summary>
        [JsonIgnore]
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public DateTime? DataCadastro { get; set; }
        public DateTime? DataDesativacao { get; set; }
        public string Descricao { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime? DataInstalacaoSoftwareBasico { get; set; }
        public TimeSpan? HoraInstalacaoSoftwareBasico { get; set; }
        public string NumeroSerie { get; set; }
        public int CodECFVersoes { get; set; }
        public bool IncideAcrescimoDescontoISS { get; set; }
        public bool MFDAdicional { get; set; }
        public DateTime? DataFalhaEnvioArquivoEstoqueFisco { get; set; }
        public int NumeroECF { get; set; }

    }
}
