namespace Jalritor.NFS_e.Entidade
{
    /// <summary>
    /// Where an invoice stands with the city hall. The values 1 to 4 are the ABRASF lot
    /// situations; the others are the program's own states of the invoice.
    /// </summary>
    public enum TipoSituacaoNFSe
    {
        Aguardando = 0,
        Nao_Recebido = 1,
        Nao_Processado = 2,
        Processado_Com_Erro = 3,
        Processado_Com_Sucesso = 4,
        Inconformidade = 5,
        Cancelado = 6
    }
}
