/*
 * Status reply for a Sicoob movement request: total records, records per file, file count and the
 * ids of the files.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class SituacaoSolicitacaoMovimentacaoResponse
    {
        public ResultadoSituacaoSolicitacaoMovimentacaoResponse resultado { get; set; } 

    }

    class ResultadoSituacaoSolicitacaoMovimentacaoResponse
    {
        public int quantidadeTotalRegistros { get; set; }
        public int quantidadeRegistrosArquivo { get; set; }
        public int quantidadeArquivo { get; set; }
        public List<int> idArquivos { get; set; }
    }
}
