/*
 * Parses a Getnet fixed-width settlement file into extract records. The first non-blank line must
 * identify the file as Getnet. Type "1" header lines set the payment modality for the type "2"
 * detail lines that follow them. Only details under the PG, PF or LQ modalities become records. A
 * type "9" line or the end of the stream stops parsing.
 */
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Jalritor.Impostos;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Getnet
{
    class Integracao
    {
        internal List<Entidades.ConciliadorasCartoesExtratos> RetornaDados(Stream arquivo)
        {
            var retornoExtrato = new List<Entidades.ConciliadorasCartoesExtratos>();

            StreamReader reader = new StreamReader(arquivo);

            var tipoRegistro = string.Empty;
            var modalidade = string.Empty;
            var primeiraLinha = true;
            // CanRead stays true while the reader is open. The loop really ends on a null line or
            // a type "9" trailer.
            while (reader.BaseStream.CanRead)
            {
                var row = reader.ReadLine();

                if (row == null) break;
                if (row == "") continue;

                // The first non-blank line must be at least 67 characters long and have "GETNET"
                // at columns 60–65, or the reader is closed and parsing is rejected.
                if (primeiraLinha && (row.Length < 67 || row.Substring(60, 6) != "GETNET"))
                {
                    reader.Close();
                    throw new RegraDeNegocioException("Arquivo selecionado não é da conciliadora Getnet.");
                }
                primeiraLinha = false;

                tipoRegistro = row.Substring(0, 1);

                if (tipoRegistro == "9") break;
                // The modality is read from columns 168–169 of the header and applies to every
                // detail line until the next type "1" line.
                if (tipoRegistro == "1") modalidade = row.Substring(168, 2);
                if (tipoRegistro == "2" && (modalidade == "PG" || modalidade == "PF" || modalidade == "LQ"))
                {
                    var registro = new ConciliadorasCartoesExtratos();

                    registro.TipoOperacao = row.Substring(171, 1) == "+" ? Entidades.Enumerados.TipoOperacao.Credito : Entidades.Enumerados.TipoOperacao.Debito;
                    registro.ConciliadoraCartao = Entidades.Enumerados.ConciliadoraCartao.Getnet;
                    registro.IDTransacaoCartao = row.Substring(134, 6);
                    registro.Parcela = row.Substring(108, 2).Byte();
                    registro.TotalParcelas = row.Substring(106, 2).Byte();
                    
                    // Amounts are ten integer digits plus two decimal digits joined with a comma.
                    // For example, net "0000001000"+"50" gives 1000,50 and fee "0000000020"+"00"
                    // gives 20,00, so the gross is 1020,50.
                    registro.ValorBruto = (row.Substring(110, 10) + "," + row.Substring(120, 2)).Decimal() + (row.Substring(94, 10) + "," + row.Substring(104, 2)).Decimal();
                    registro.ValorTaxa = (row.Substring(94, 10) + "," + row.Substring(104, 2)).Decimal();
                    registro.ValorLiquido = (row.Substring(110, 10) + "," + row.Substring(120, 2)).Decimal();
                    // The payment date is stored as DDMMYYYY in columns 122–129, so "05032024"
                    // gives day 5, month 3, year 2024.
                    registro.DataPagamento = new DateTime(row.Substring(126, 4).Int(), row.Substring(124, 2).Int(), row.Substring(122, 2).Int());

                    retornoExtrato.Add(registro);
                }
            }
            reader.Close();

            // A file that passes the header check but yields no qualifying detail lines is
            // rejected rather than returning an empty list.
            if (!retornoExtrato.Any()) throw new RegraDeNegocioException("Arquivo sem movimentação do tipo PG - Pagamento Normal ou PF Pagamento Futuro.");
            return retornoExtrato;
        }
    }
}
