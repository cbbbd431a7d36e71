using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Banrisul
{
    /// <summary>
    /// Reader of the Banrisul settlement file. The acquirer's file layout is not held in this
    /// codebase, so a file is refused with a business error and nothing is stored, as the
    /// conciliators without a client are refused.
    /// </summary>
    class Integracao
    {
        internal List<Entidades.ConciliadorasCartoesExtratos> RetornaDados(Stream arquivo)
        {
            throw new RegraDeNegocioException("Leitura do arquivo da conciliadora Banrisul não disponível.");
        }
    }
}
