/*
 * Lists the NFS-e operations: cancelling, querying notes or RPS batches, and sending batches.
 */
namespace Jalritor.NFS_e.UtilNfse
{
    public enum TipoServicoNFSe
    {
        Servico_cancelar_nfse,
        Servico_consultar_lote_rps,
        Servico_consultar_nfse,
        Servico_consultar_nfse_rps,
        Servico_consultar_situacao_lote_rps,
        Servico_enviar_lote_rps
    }
}
