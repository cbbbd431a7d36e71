/*
 * Holds one stock record for the tax authority as a flat view model: the company, the reference
 * date, an optional send date, the file name and content, the receipt number, the send status and
 * the returned message.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.BlocoX.Entidades
{
    public class MV_EstoqueFisco
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime DataReferencia { get; set; }
        public DateTime? DataEnvioFisco { get; set; }
        public string NomeArquivoEstoque { get; set; }
        public string NumeroRecibo { get; set; }
        public StatusEnvioEstoqueFisco StatusEnvio { get; set; }
        public string ArquivoBlocoXEstoque { get; set; }
        public string MensagemRetorno { get; set; }
    }
}
