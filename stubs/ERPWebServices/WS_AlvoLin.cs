// Stand-in for the ERP server's WS_AlvoLin SOAP service (WS_AlvoLin.asmx), which the PDV (015) and PDVSinc (016)
// call: each operation with the signature of the programs' generated proxies (a parameter only one program sends
// comes last), working on the ERP database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace ERPWebServices
{
    /// <summary>
    /// The Authentication header as the programs send it: the PDV its token and logged user, PDVSinc a user
    /// name and password.
    /// </summary>
    [XmlRoot(Namespace = "http://tempuri.org/")]
    public class Authentication : SoapHeader
    {
        public string Token;
        public int CodUsuario;
        public string UserName;
        public string Password;
    }

    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(Name = "WS_AlvoLinSoap", Namespace = "http://tempuri.org/")]
    public class WS_AlvoLin : WebService
    {
        public Authentication AuthenticationValue;

        private static string Erro(Exception ex) => "Erro: " + ex.Message;

        [WebMethod]
        public bool VerificaConexao() => true;

        /// <summary>The version to install; none is newer than the caller's.</summary>
        [WebMethod]
        public string VerificaAtualizacoes(string Versao, string Protocolo, string URLSolicitacao, int CodEmpresas) => "";

        /// <summary>Contracted-plan check: no module is contracted.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public bool VerificarModuloAtivo(int modulo) => false;

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataSet ConsultaSQLDataset(string SQL)
        {
            var ds = new DataSet();
            ds.Tables.Add(Banco.Tabela(SQL));
            return ds;
        }

        [WebMethod, SoapHeader("AuthenticationValue")]
        public DataTable GeraTabelaWeb(string SQL) => Banco.Tabela(SQL);

        /// <summary>Campo of the first row of SQL, or of the row of Tabela whose Cod is Chave; "" when none.</summary>
        [WebMethod, SoapHeader("AuthenticationValue")]
        public string PegaCampo(string Tabela, string Campo, int Chave, string SQL)
        {
            try
            {
                var dt = string.IsNullOrEmpty(SQL) ? Banco.Tabela("SELECT " + Campo + " FROM " + Tabela + " WHERE Cod = @Chave", new[] { new KeyValuePair<string, object>("Chave", Chave) })
                                                   : Banco.Tabela(SQL);
                return dt.Rows.Count == 0 || dt.Rows[0][Campo] is DBNull ? "" : Convert.ToString(dt.Rows[0][Campo]);
            }
            catch (Exception ex) { return Erro(ex); }
        }
    }
}
