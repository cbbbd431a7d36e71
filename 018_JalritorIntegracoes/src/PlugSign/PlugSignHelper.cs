/*
 * Builds a new Accept: application/json header on each call. EnviarSolicitacoes adds it to its
 * PlugSign requests.
 */
using Jalritor.Util.API.Entidades;


namespace Jalritor.Integracoes.PlugSign
{
    internal class PlugSignHelper
    {
        internal static ParameterHeader RetornaParameterHeader()
        {
            ParameterHeader parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Accept";
            parameterHeader.Value = "application/json";

            return parameterHeader;
        }
    }
}
