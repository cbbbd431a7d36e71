/*
 * Carries the result of sending one note item to the integration: the note, product and lot key,
 * the integration type, the remote ID, the success flag and the error reason. It is handed to
 * GravarStatusIntegracao.Gravar.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Notas.Entidades
{
    class NotaIntegracoes
    {
        public int CodNotas { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public int? IDIntegracao { get; set; }
        public TipoIntegracao TipoIntegracao { get; set; }
        public bool Integrado { get; set; }
        public string Motivo { get; set; }
    }
}
