/*
 * Credentials and environment for the Fusion service. In PedidosExpedicoes, a TipoAmbiente of 2
 * calls homologation and 1 calls production.
 */
namespace Jalritor.Integracoes.Fusion.Entidades
{
    public class Configuracao
    {
        #region "Propriedades"

        public string Login { get; set; }
        public string Senha { get; set; }
        public int TipoAmbiente { get; set; }

        #endregion "Propriedades"
    }
}
