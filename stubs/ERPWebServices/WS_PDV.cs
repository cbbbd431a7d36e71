// Stand-in for the ERP server's WS_PDV SOAP service (WS_PDV.asmx), which PDVSinc (016) calls: each operation with
// the signature of the program's generated proxy, working on the ERP database.
using System;
using System.Data;
using System.Web.Services;

namespace ERPWebServices
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(Name = "WS_PDVSoap", Namespace = "http://tempuri.org/")]
    public class WS_PDV : WebService
    {
        [WebMethod]
        public bool VerificaConexao() => true;

        [WebMethod]
        public DataSet ConsultaSQLDataset(string SQL)
        {
            var ds = new DataSet();
            ds.Tables.Add(Banco.Tabela(SQL));
            return ds;
        }
    }
}
