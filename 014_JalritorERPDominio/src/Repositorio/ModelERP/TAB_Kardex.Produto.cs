// Members of the stock ledger (Kardex) that the stock rules write and read; the map leaves them to
// EF's conventions.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Kardex : EntidadeRN, IEntidade
    {
        public byte? TipoEstoque { get; set; }
        public string Lote { get; set; }
        public long? NumeroNota { get; set; }
        public DateTime? Data { get; set; }
        /// <summary>
        /// The movement's kind as the one-character code of TipoAcertoEstoque (E entry, S exit...).
        /// </summary>
        public string Situacao { get; set; }
        public string Motivo { get; set; }
        public int? CodPacking { get; set; }
        public int? CodProducoesSementes { get; set; }
        public int? CodProducoes { get; set; }
        public int? CodProducao { get; set; }
        public int? CodAgroAtividades { get; set; }
        public bool? DescarteProducaoSemente { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
