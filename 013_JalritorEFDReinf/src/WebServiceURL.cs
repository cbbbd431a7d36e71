using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// The synchronous services use the fazenda.gov.br hosts while the asynchronous API uses
    /// economia.gov.br hosts; the two sets are not interchangeable.
    /// </summary>
    public class WebServiceURL
    {
        #region "Métodos"

        #region "URLs -> Modo Síncrono "

        /// <summary>
        /// Método para defenir o endereço do serviço da EFD-REINF em ambiente de Produção e Produção Restrita a partir da classe de ambiente
        /// </summary>
        /// <param name="reinf">EFD-REINF - > Contem as informações de ambiente</param>
        /// <returns>URL da Efd-Reinf</returns>
        public static string DefineURL(Reinf reinf)
        {
            string sURL = "";
            // Any ambiente value other than Producao or Producao_Restrita matches no case, so the
            // method returns an empty string rather than throwing; callers must check for it.
            switch ((Tipo_Ambiente)reinf.Evento_tipoAmbiente)
            {
                case Tipo_Ambiente.Producao:
                    {
                        sURL = "https://reinf.receita.fazenda.gov.br/WsREINF/RecepcaoLoteReinf.svc";
                        break;
                    }
                case Tipo_Ambiente.Producao_Restrita:
                    {
                        sURL = "https://preprodefdreinf.receita.fazenda.gov.br/wsreinf/RecepcaoLoteReinf.svc";
                        break;
                    }
            }
            return sURL;
        }

        /// <summary>
        /// Método para defenir o endereço do serviço da EFD-REINF em ambiente de Produção e Produção Restrita a partir da classe de ambiente
        /// </summary>
        /// <param name="reinf">EFD-REINF - > Contem as informações de ambiente</param>
        /// <returns>URL da Efd-Reinf</returns>
        public static string DefineURLConsulta(Reinf reinf)
        {
            string sURL = "";
            // Same environment rule as DefineURL: an unmatched code returns an empty string.
            switch ((Tipo_Ambiente)reinf.Evento_tipoAmbiente)
            {
                case Tipo_Ambiente.Producao:
                    {
                        sURL = "https://reinf.receita.fazenda.gov.br/WsReinfConsultas/ConsultasReinf.svc";
                        break;
                    }
                case Tipo_Ambiente.Producao_Restrita:
                    {
                        sURL = "https://preprodefdreinf.receita.fazenda.gov.br/WsReinfConsultas/ConsultasReinf.svc";
                        break;
                    }
            }
            return sURL;
        }

        #endregion "URLs -> Modo Síncrono "

        #region "URLs -> Modo Assinscrono"
        /// <summary>
        /// Método para devolver a parte inicial do link para os requistos em 26/05/2021
        /// </summary>
        /// <param name="ambiente">Códi do ambiente da EFD-REINF REINF</param>
        /// <returns>Base do URL</returns>
        public static string RetornaBaseURLAssincrono(byte ambiente)
        {
            string BaseUrl = "";

            // Unknown ambiente codes yield an empty base address; concatenating it with an API
            // path then gives a relative path only, e.g. "/recepcao/lotes".
            switch ((Tipo_Ambiente)ambiente)
            {
                case Tipo_Ambiente.Producao:
                    {
                        BaseUrl = "https://reinf.receita.economia.gov.br";
                        break;
                    }
                case Tipo_Ambiente.Producao_Restrita:
                    {
                        BaseUrl = "https://pre-reinf.receita.economia.gov.br";
                        break;
                    }
            }
            return BaseUrl;
        }
        /// <summary>
        /// Método para devolver a parte da API do link para os requistos em 26/05/2021
        /// </summary>        
        /// <returns>Api do URL</returns>
        public static string RetornaApiURLRecepcaoAssincrono()
        {
            return string.Format("/recepcao/lotes");
        }

        /// <summary>
        /// Método para devolver a parte da API do link para os requistos em 26/05/2021
        /// </summary>        
        /// <returns>Api do URL</returns>
        public static string RetornaApiURLConsultaAssincrono(string protocolo)
        {
            // protocolo is inserted unescaped; a null protocolo formats as empty, giving
            // "/consulta/lotes/".
            return string.Format("/consulta/lotes/{0}", protocolo);
        }

        /// <summary>
        /// Método para devolver a parte da API do link para os requistos em 26/05/2021
        /// </summary>        
        /// <returns>Api do URL</returns>
        public static string RetornaApiURLConsultaReciboAssincrono(CodigoEvento evento, string endPoint)
        {
            // The recibo path interpolates evento through string.Format, so the CodigoEvento
            // member name (via ToString) lands in the path, not its numeric value; renaming enum
            // members changes the URL.
            return string.Format("/consulta/reciboevento/{0}/{1}", evento, endPoint);
        }
        #endregion
        #endregion "Métodos"

    }
}
