using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes
{
    /// <summary>
    /// The receipt printing's settings: the TEF settings name the manager (token) and its receipt
    /// printer. The operations build it with the request's context left out (null).
    /// </summary>
    public partial class Impressao
    {
        public Impressao(TransacaoTEFParametrosControle parametros, HttpContext context)
        {
            _parametros = parametros;
        }
    }
}
