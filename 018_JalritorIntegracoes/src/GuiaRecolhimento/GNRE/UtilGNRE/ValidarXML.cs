using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Xml;

namespace Jalritor.Integracoes.GuiaRecolhimento.GNRE.UtilGNRE
{
    /// <summary>
    /// Checks a batch before it is sent against the formats the portal's layout sets for its
    /// values: amounts with two decimals and a point, dates as yyyy-MM-dd, CNPJ with 14 digits,
    /// CPF with 11, municipalities with 5 and postcodes with 8. Every fault found is listed in one
    /// exception.
    /// </summary>
    public static class ValidarXML
    {
        private const string Namespace = "http://www.gnre.pe.gov.br";

        private static readonly Dictionary<string, string> Formatos = new Dictionary<string, string>
        {
            { "valorGNRE", @"^(0|[1-9]\d{0,12})\.\d{2}$" },
            { "valor", @"^(0|[1-9]\d{0,12})\.\d{2}$" },
            { "dataPagamento", @"^\d{4}-\d{2}-\d{2}$" },
            { "dataVencimento", @"^\d{4}-\d{2}-\d{2}$" },
            { "CNPJ", @"^\d{14}$" },
            { "CPF", @"^\d{11}$" },
            { "municipio", @"^\d{5}$" },
            { "cep", @"^\d{8}$" },
        };

        public static void ValidarXMLEnvio(XmlDocument xml)
        {
            if (xml?.DocumentElement == null || xml.DocumentElement.LocalName != "TLote_GNRE" || xml.DocumentElement.NamespaceURI != Namespace)
                throw new Exception("XML de envio da GNRE inválido: o lote TLote_GNRE não foi encontrado.");

            var erros = new List<string>();
            foreach (var formato in Formatos)
            {
                foreach (XmlNode node in xml.DocumentElement.GetElementsByTagName(formato.Key, Namespace))
                {
                    // An extra field's value is free text (an access key, a date).
                    if (node.ParentNode?.LocalName == "campoExtra")
                        continue;
                    if (!Regex.IsMatch(node.InnerText ?? "", formato.Value))
                        erros.Add(string.Format("Valor \"{0}\" inválido no campo {1}.", node.InnerText, formato.Key));
                }
            }

            if (xml.DocumentElement.GetElementsByTagName("TDadosGNRE", Namespace).Count == 0)
                erros.Add("O lote não possui guias.");

            if (erros.Count > 0)
                throw new Exception("XML de envio da GNRE inválido:" + Environment.NewLine + string.Join(Environment.NewLine, erros));
        }
    }
}
