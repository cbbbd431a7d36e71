/*
 * Looks up a Brazilian postal code by reading the ViaCEP XML response into a DataSet and copying
 * the first row of its first table into an Endereco. Consulta returns null when the service
 * reports an error or sends back no row. Any failure is wrapped in an exception that starts with a
 * fixed unavailability message. ValidaCEP builds on Consulta and counts any non-null address as
 * valid.
 */
using System;
using System.Data;
using System.Linq;
using System.Net;

namespace Jalritor.Util.Cliente.ConsultaEndereco
{
    using System;
    using System.Data;
    using System.Linq;

    public class ConsultaEndereco
    {
        public class Endereco
        {
            
            public virtual string CEP { get; set; }			
            public virtual string Logradouro { get; set; }			
            public virtual string Complemento { get; set; }		
            public virtual string Bairro { get; set; }			
            public virtual string Cidade { get; set; }			
            public virtual string UF { get; set; }			
            public virtual int CodigoIBGE { get; set; }			
        }

        public Endereco Consulta(string CEP)
        {
            try
            {
                // SecurityProtocol is a static, process-wide setting, so this assignment also
                // changes the protocol for every later HTTPS request in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                DataSet ds = new DataSet();
                ds.ReadXml("https://viacep.com.br/ws/" + CEP + "/xml/");
                if(ds != null)
                    if(ds.Tables.Count > 0)
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            // For an unknown code the service answers with an erro element instead
                            // of address fields, so the presence of that column alone means not
                            // found.
                            if (ds.Tables[0].Columns.Contains("erro"))
                            {
                                return null;
                            }
                            Endereco end = new Endereco();
                            // Each field is read by column name from the first row; a missing
                            // column makes the indexer throw, and the catch below wraps that
                            // exception.
                            end.CEP = ds.Tables[0].Rows[0]["cep"].ToString();
                            end.Logradouro = ds.Tables[0].Rows[0]["logradouro"].ToString();
                            end.Complemento = ds.Tables[0].Rows[0]["complemento"].ToString();
                            end.Bairro = ds.Tables[0].Rows[0]["bairro"].ToString();
                            end.Cidade = ds.Tables[0].Rows[0]["localidade"].ToString();
                            end.UF = ds.Tables[0].Rows[0]["uf"].ToString();
                            // CodigoIBGE is the only non-text field; its text goes through the Int
                            // extension.
                            end.CodigoIBGE = ds.Tables[0].Rows[0]["ibge"].ToString().Int();
                            return end;
                        }
                // This is reached when the response has no table or no row, so an empty answer
                // also yields null.
                return null;
            }
            catch (Exception x)
            {
                throw new Exception("Consulta indisponível no momento. " + x.Message, x);
            }
        }

        /// <summary>
        /// Returns true for any address Consulta finds and false for null; a failed lookup throws
        /// instead of returning false, wrapped a second time.
        /// </summary>
        public bool ValidaCEP(string CEP)
        {
            try
            {
                Endereco endereco = new Endereco();
                endereco = this.Consulta(CEP);
                if (endereco != null)
                    return true;

                return false;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }
    }



}
