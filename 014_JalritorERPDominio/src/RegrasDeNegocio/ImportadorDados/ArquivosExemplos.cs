/*
 * Builds and delivers a blank two-row CSV template for one type of import spreadsheet. The chosen
 * file type selects a template name and a map of columns from one of the column enums. The first
 * row holds the name in its first cell, followed by empty cells. The second row holds the column
 * texts, separated by semicolons. The text is then handed to GerarReport, bound to the given
 * UpdatePanel, as a CSV.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.Util.Report;
using System.Collections.Generic;
using System.Text;
using System.Web;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    public class ArquivosExemplos
    {
        public static void Gerar(UpdatePanel upp, TipoArquivo tipoArquivo)
        {
            string nome = string.Empty;
            IDictionary<string, string> cols = new Dictionary<string, string>();
            // A file type with no case here leaves the name empty and the column map empty, so
            // both rows come out blank.
            switch (tipoArquivo)
            {
                case TipoArquivo.Clientes:
                    nome = "Planilha_Clientes";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasCliente>(true);
                    break;
                case TipoArquivo.ClientesInscricoes:
                    nome = "Planilha_ClientesInscricoes";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasInscricaoEstadual>(true);
                    break;
                case TipoArquivo.ClientesDadosBancarios:
                    nome = "Planilha_ClientesDadosBancarios";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasDadosBancarios>(true);
                    break;
                case TipoArquivo.Produtos:
                    nome = "Planilha_Produtos";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasProduto>(true);
                    break;
                case TipoArquivo.Grades:
                    nome = "Planilha_Grades";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasGrade>(true);
                    break;
                case TipoArquivo.FinanceiroTitulos:
                    nome = "Planilha_FinanceiroTitulos";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasFinanceiroTitulos>(true);
                    break;
                case TipoArquivo.EstoquesECustos:
                    nome = "Planilha_EstoquesECustos";
                    cols = EnumHelper.RetornaListaDoEnumerado<ColunasEstoqueCustos>(true);
                    break;
            }
            StringBuilder arquivo = new StringBuilder();
            string linha = string.Empty;
            // The first row gets the same number of cells as the header row: with 3 columns, i=0
            // writes the name and i=1 and i=2 each add ";", giving "Planilha_Clientes;;".
            for (int i = 0; i < cols.Count; i++)
            {
                if (i > 0)
                    linha += ";";
                else
                    linha += nome;
            }
            arquivo.AppendLine(linha);
            linha = string.Empty;
            // Headers follow the dictionary's enumeration order, joined by ";" with no trailing
            // separator.
            foreach (var item in cols)
            {
                if (linha.Length > 0)
                    linha += ";";

                linha += item.Value;
            }
            arquivo.AppendLine(linha);
            // The text passed on is the UTF-8 decoding of these bytes, not the bytes themselves.
            byte[] byteArray = Encoding.UTF8.GetBytes(arquivo.ToString());
            string txtArquivoImp = Encoding.UTF8.GetString(byteArray);
            // The template name also serves as the report's file name.
            new GerarReport(upp).Gerar(txtArquivoImp, GerarReport.Format.CSV, nome, true);
        }
    }
}
