/*
 * Builds a fixed-width text declaration file from a Dime object. The constructor resolves the
 * Arquivos/DIME folder for the web application and creates it if needed, removes any earlier file
 * for the same reference period and keeps the Dime. GerarArquivo then calls each record builder in
 * a set order. Each builder sorts its list, joins the fields into the shared linha string and
 * appends that line to the shared StringBuilder. Amounts go through FormatHelper.FormataDecimal,
 * codes are zero-padded and names are space-padded to fixed widths. The closing records count the
 * entities, and the file is written only when the buffer holds text; the Dime then receives the
 * file name and virtual folder.
 */
using Jalritor.DIME.Entidade;
using Jalritor.DIME.UtilDIME;
using ConversorHelper = Evvavex.Util.ConversorHelper;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;

namespace Jalritor.DIME
{
    public class ArquivoDIME
    {
        /// <summary>
        /// Buffer for the whole file. It is created anew by each GerarArquivo call, and every
        /// record builder appends to it, so the builders depend on GerarArquivo having created it
        /// first.
        /// </summary>
        private StringBuilder sb;

        /// <summary>
        /// Physical folder returned by MapPath. It is joined with nomeArquivo and a backslash to
        /// build the path used for deletion and writing.
        /// </summary>
        private String diretorio { get; set; }
        /// <summary>
        /// Relative folder. After the constructor runs it holds "Arquivos/DIME", which is the value
        /// handed back in the Path of the generated-file entity.
        /// </summary>
        private String diretorioVirtual { get; set; }

        /// <summary>
        /// File name derived from the reference period: a period "X" gives "ArquivoDIME_X.txt".
        /// </summary>
        private String nomeArquivo { get; set; }
        private String nomeArquivoVirtual { get; set; }

        /// <summary>
        /// Declaration stored by the constructor. GerarArquivo passes it to every builder and
        /// returns it with NomeArquivo filled in.
        /// </summary>
        Dime Dime = null;
        /// <summary>
        /// Scratch line shared by all builders. Each builder resets it with the record's Registro
        /// before appending fields, so nothing from the previous line carries over.
        /// </summary>
        string linha = string.Empty;
        /// <summary>
        /// Padding characters: spaces for text fields, zeros for numeric codes and counts.
        /// </summary>
        char espaco = ' ';
        char zero = '0';

        /// <summary>
        /// Runs inside an ASP.NET request, because it calls HttpContext.Current.Server.MapPath.
        /// Outside a request, HttpContext.Current is null.
        /// </summary>
        public ArquivoDIME(Dime dime)
        {
            // gerar o caminho da pasta.
            diretorioVirtual = "Arquivos";
            // The parent Arquivos folder is ensured first, then the DIME subfolder beneath it.
            diretorio = HttpContext.Current.Server.MapPath(diretorioVirtual);
            if (!Directory.Exists(diretorio)) Directory.CreateDirectory(diretorio);

            diretorioVirtual = "Arquivos/DIME";
            diretorio = HttpContext.Current.Server.MapPath(diretorioVirtual);
            if (!Directory.Exists(diretorio)) Directory.CreateDirectory(diretorio);


            nomeArquivo = "ArquivoDIME_" + dime.Contribuinte.PeriodoReferencia + ".txt";
            nomeArquivoVirtual = "Arquivos/DIME/" + nomeArquivo;

            // Removing the old file matters because GerarArquivo writes only when the buffer has
            // text. Without this step, a file from an earlier run for the same period could
            // remain.
            if (File.Exists(diretorio + "\\" + nomeArquivo))
                File.Delete(diretorio + "\\" + nomeArquivo);

            // A missing period stops construction with a generic Exception, so GerarArquivo cannot
            // be reached for that Dime.
            if (string.IsNullOrEmpty(dime.Contribuinte.PeriodoReferencia))
                throw new Exception("Período de Referência não informado!");

            Dime = dime;

        }

        /// <summary>
        /// The call order below is the line order of the file. The closing records must come last,
        /// because they count the entities the other builders wrote.
        /// </summary>
        public Dime GerarArquivo()
        {
            sb = new StringBuilder();

            GeraRegistroContabilista(Dime);
            GeraRegistroContribuinte(Dime);
            GeraRegistroValoresFiscaisEntrada(Dime);
            GeraRegistroValoresFiscaisSaida(Dime);
            GeraRegistroValoresFiscais(Dime);
            GeraRegistroApuracaoDebitos(Dime);
            GeraRegistroApuracaoCreditos(Dime);
            GeraRegistroCalculoImposto(Dime);
            GeraRegistroCreditosAutorizacoesEspeciais(Dime);
            GeraRegistroEntradasEstado(Dime);
            GeraRegistroSaidasEstado(Dime);
            GeraRegistroInventarioReceitaBruta(Dime);
            GeraRegistroAtivo(Dime);
            GeraRegistroPassivo(Dime);
            GeraRegistroDemonstracaoResultados(Dime);
            GeraRegistroDetalhamentoDespesas(Dime);
            GeraRegistroEncerramento(Dime);

            // The file and the NomeArquivo entity are produced only when at least one line was
            // appended.
            if (sb.Length > 0)
            {
                // StreamWriter with a path creates or overwrites the file using UTF-8 without a
                // byte-order mark.
                StreamWriter arquivo = new StreamWriter(diretorio + "\\" + nomeArquivo);
                arquivo.Write(sb);
                arquivo.Close();

                // Fully qualified because this class has the same name as the entity that carries
                // the file's name and folder.
                Entidade.ArquivoDIME arq = new Entidade.ArquivoDIME();
                arq.Nome = nomeArquivo;
                // The virtual folder is stored, not the physical path, so callers get a path
                // relative to the application.
                arq.Path = diretorioVirtual;

                Dime.NomeArquivo = arq;
            }

            return Dime;
        }

        /// <summary>
        /// Writes exactly one line from dime.Contador: Registro, Quadro, CPF as given, the name at
        /// 50 characters and DataHora.
        /// </summary>
        private void GeraRegistroContabilista(Dime dime)
        {
            DadosContabilista x = new DadosContabilista();
            x = dime.Contador;
            // 20 - Dados do Contabilista
            linha = x.Registro;
            linha += x.Quadro.ToString();
            // CPF is appended unpadded, so its width depends entirely on the stored value.
            linha += x.CPF.ToString();
            // The name is padded and cut to exactly 50 characters.
            linha += x.Nome.PadRight(50, espaco).Substring(0, 50);
            // DataHora is padded on the right with zeros to 14 characters, e.g. "1234" becomes
            // "12340000000000". PadRight never shortens a longer value.
            linha += x.DataHora.PadRight(14, '0');
            sb.AppendLine(linha);
        }
        /// <summary>
        /// Writes exactly one line from dime.Contribuinte, with the inscription number fixed at 9
        /// characters and the name at 50.
        /// </summary>
        private void GeraRegistroContribuinte(Dime dime)
        {
            DadosEmpresa x = new DadosEmpresa();
            x = dime.Contribuinte;
            // 21 - Identificação do Contribuinte usuário do sistema.
            linha = x.Registro;
            linha += x.Quadro.ToString();
            // Short numbers are zero-padded on the left, e.g. "12345" becomes "000012345". Longer
            // ones keep their last 9 characters, e.g. "1234567890" becomes "234567890".
            if (!(x.NumeroInscricao.Length > 9))
                linha += x.NumeroInscricao.PadLeft(9, zero);
            else
                linha += x.NumeroInscricao.ToString().Substring(x.NumeroInscricao.Length - 9, 9);
            linha += x.NomeContribuinte.PadRight(50, espaco).Substring(0, 50);
            // The period and the following flags are written as their ToString text with no
            // padding, so their widths come from the stored values.
            linha += x.PeriodoReferencia.ToString();
            linha += x.TipoDeclaracao.ToString();
            linha += x.RegimeApuracao.ToString();
            linha += x.PorteEmpresa.ToString();
            linha += x.ApuracaoConsolidada.ToString();
            linha += x.ApuracaoCentralizada.ToString();
            linha += x.TransferenciaCreditosPeriodo.ToString();
            linha += x.PossuiCreditoPresumido.ToString();
            linha += x.PossuiCreditoIncentivoFiscal.ToString();
            linha += x.Movimento.ToString();
            linha += x.Substitutotributario.ToString();
            linha += x.PossuiEscritaContabil.ToString();
            // The worker count is zero-padded to 5 characters, e.g. "12" becomes "00012".
            linha += x.QuantidadeTrabalhadores.PadLeft(5, zero);
            sb.AppendLine(linha);
        }
        /// <summary>
        /// Writes one line per inbound entry, sorted by the CFOP string, with eight amounts after
        /// the code.
        /// </summary>
        private void GeraRegistroValoresFiscaisEntrada(Dime dime)
        {
            List<ValoresFiscaisEntrada> vfe = new List<ValoresFiscaisEntrada>();
            vfe = dime.listValoresEntrada.OrderBy(x => x.CFOP).ToList();

            foreach (var x in vfe)
            {
                // 31 - Valores Fiscais (Entrada)
                linha = x.Registro;
                linha += x.Quadro.ToString();
                // The result of ConversorHelper.SomenteNumeros is zero-padded on the left to 5
                // characters.
                linha += ConversorHelper.SomenteNumeros(x.CFOP).PadLeft(5, zero);
                // Each amount field is at least 17 characters (FormataDecimal's default width).
                // PadLeft does not cut a longer value.
                linha += FormatHelper.FormataDecimal(x.ValorContabil);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculo);
                linha += FormatHelper.FormataDecimal(x.ValorImpostoCreditado);
                linha += FormatHelper.FormataDecimal(x.ValorIsentas);
                linha += FormatHelper.FormataDecimal(x.ValorOutras);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculoImpostoRetido);
                linha += FormatHelper.FormataDecimal(x.ValorImpostoRetido);
                linha += FormatHelper.FormataDecimal(x.ValorImpostoDIFAL);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Same layout as the inbound records, except that the imposto debitado amount replaces the
        /// credited one.
        /// </summary>
        private void GeraRegistroValoresFiscaisSaida(Dime dime)
        {
            List<ValoresFiscaisSaida> vfe = new List<ValoresFiscaisSaida>();
            vfe = dime.listValoresSaida.OrderBy(x => x.CFOP).ToList();

            foreach (var x in vfe)
            {
                // 32 - Valores Fiscais (Saída)
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += ConversorHelper.SomenteNumeros(x.CFOP).PadLeft(5, zero);
                linha += FormatHelper.FormataDecimal(x.ValorContabil);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculo);
                linha += FormatHelper.FormataDecimal(x.ValorImpostoDebitado);
                linha += FormatHelper.FormataDecimal(x.ValorIsentas);
                linha += FormatHelper.FormataDecimal(x.ValorOutras);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculoImpostoRetido);
                linha += FormatHelper.FormataDecimal(x.ValorImpostoRetido);
                // The last amount is always written from zero, which yields 17 zeros whatever
                // ValorDecimal returns.
                linha += FormatHelper.FormataDecimal(0);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Writes one line per summary item, sorted numerically by Item, as Registro, Quadro, a
        /// 3-digit item and an amount.
        /// </summary>
        private void GeraRegistroValoresFiscais(Dime dime)
        {
            List<ResumoValoresFiscais> vfs = new List<ResumoValoresFiscais>();
            vfs = dime.listResumoValores.OrderBy(x => x.Item).ToList();

            foreach (var x in vfs)
            {
                // 33 - Resumo dos Valores Fiscais 
                linha = x.Registro;
                linha += x.Quadro.ToString();
                // Item 7 becomes "007". Items above 999 would keep all their digits.
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Debit summary lines use the same item-and-amount layout, sorted by Item.
        /// </summary>
        private void GeraRegistroApuracaoDebitos(Dime dime)
        {
            List<ResumoApuracaoDebitos> ad = new List<ResumoApuracaoDebitos>();
            ad = dime.listResumoApuracaoDebitos.OrderBy(x => x.Item).ToList();

            foreach (var x in ad)
            {
                // 35 - Resumo da Apuração - Débitos 
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Credit summary lines use the same item-and-amount layout, sorted by Item.
        /// </summary>
        private void GeraRegistroApuracaoCreditos(Dime dime)
        {
            List<ResumoApuracaoCreditos> ac = new List<ResumoApuracaoCreditos>();
            ac = dime.listResumoApuracaoCreditos.OrderBy(x => x.Item).ToList();

            foreach (var x in ac)
            {
                // 36 - Resumo da Apuração - Créditos
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        private void GeraRegistroCalculoImposto(Dime dime)
        {
            List<CalculoImposto> ci = new List<CalculoImposto>();
            // Sorted by Ordem, not Item, so the printed item codes follow whatever sequence Ordem
            // defines.
            ci = dime.listCalculoImposto.OrderBy(x => x.Ordem).ToList();

            foreach (var x in ci)
            {
                // 37 - Cálculo do ICMS a Recolher ou Saldo Credor a Transportar
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Writes one line per special-authorization credit, sorted by Sequencia.
        /// </summary>
        private void GeraRegistroCreditosAutorizacoesEspeciais(Dime dime)
        {
            List<CreditosAutorizacoesEspeciais> caes = new List<CreditosAutorizacoesEspeciais>();
            caes = dime.listCreditosAutorizacoesEspeciais.OrderBy(x => x.Sequencia).ToList();

            foreach (var x in caes)
            {
                // 46 - Créditos decorrentes de Autorizações Especiais
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Sequencia.ToString().PadLeft(3, zero);
                // Identificacao is zero-padded to 15 characters and Origem (below) to 2. Neither
                // is shortened if longer.
                linha += x.Identificacao.PadLeft(15, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                linha += x.Origem.PadLeft(2, zero);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Writes one line per state of origin, sorted by SiglaEstado, followed by five amounts.
        /// </summary>
        private void GeraRegistroEntradasEstado(Dime dime)
        {
            List<EntradasUnidadeFederacao> eef = new List<EntradasUnidadeFederacao>();
            eef = dime.listEntradasUnidadeFederacao.OrderBy(x => x.SiglaEstado).ToList();

            foreach (var x in eef)
            {
                // 47 - Entradas para consumo ou comercialização de outros Estados
                linha = x.Registro;
                linha += x.Quadro.ToString();
                // The state abbreviation is written as stored, with no padding.
                linha += x.SiglaEstado.ToString();
                linha += FormatHelper.FormataDecimal(x.ValorContabil);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculo);
                linha += FormatHelper.FormataDecimal(x.ValorOutras);
                linha += FormatHelper.FormataDecimal(x.ValorPetroleoEnergiaEletrica);
                linha += FormatHelper.FormataDecimal(x.ValorICMSSubstituicaoTributaria);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Writes one line per destination state, sorted by SiglaEstado, with amounts split between
        /// non-contributors and contributors.
        /// </summary>
        private void GeraRegistroSaidasEstado(Dime dime)
        {
            List<SaidasUnidadeFederacao> suf = new List<SaidasUnidadeFederacao>();
            suf = dime.listSaidasUnidadeFederacao.OrderBy(x => x.SiglaEstado).ToList();

            foreach (var x in suf)
            {
                // 48 - Saídas para consumo ou uso de ente do Poder Público ou APLs ou Trade Show de outros Estados
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.SiglaEstado.ToString();
                linha += FormatHelper.FormataDecimal(x.ValorContabilNaoContribuinte);
                linha += FormatHelper.FormataDecimal(x.ValorContabilContribuinte);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculoNaoContribuinte);
                linha += FormatHelper.FormataDecimal(x.ValorBaseCalculoContribuinte);
                linha += FormatHelper.FormataDecimal(x.ValorOutras);
                linha += FormatHelper.FormataDecimal(x.ValorICMSSubstituicaoTributaria);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Inventory and gross-revenue lines use the item-and-amount layout, sorted by Item.
        /// </summary>
        private void GeraRegistroInventarioReceitaBruta(Dime dime)
        {
            List<ResumoInventarioReceitaBruta> irb = new List<ResumoInventarioReceitaBruta>();
            irb = dime.listResumoInventarioReceitaBruta.OrderBy(x => x.Item).ToList();

            foreach (var x in irb)
            {
                // 60 - Receita Bruta e Estoque Final
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Asset lines use the item-and-amount layout, sorted by Item.
        /// </summary>
        private void GeraRegistroAtivo(Dime dime)
        {
            List<Ativo> ativo = new List<Ativo>();
            ativo = dime.listAtivo.OrderBy(x => x.Item).ToList();

            foreach (var x in ativo)
            {
                //81 - Ativo
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Liability lines use the item-and-amount layout, sorted by Item.
        /// </summary>
        private void GeraRegistroPassivo(Dime dime)
        {
            List<Passivo> passivo = new List<Passivo>();
            passivo = dime.listPassivo.OrderBy(x => x.Item).ToList();

            foreach (var x in passivo)
            {
                //82 - Passivo
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Called after the asset and liability builders, so these lines come after them in the
        /// file.
        /// </summary>
        private void GeraRegistroDemonstracaoResultados(Dime dime)
        {
            List<DemonstracaoResultado> resultado = new List<DemonstracaoResultado>();
            resultado = dime.listDemonstracaoResultado.OrderBy(x => x.Item).ToList();

            foreach (var x in resultado)
            {
                //80 - Demonstração do Resultado
                linha = x.Registro;
                linha += x.Quadro;
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Expense-detail lines use the item-and-amount layout, sorted by Item.
        /// </summary>
        private void GeraRegistroDetalhamentoDespesas(Dime dime)
        {
            List<DetalhamentoDespesas> despesas = new List<DetalhamentoDespesas>();
            despesas = dime.listDetalhamentoDespesas.OrderBy(x => x.Item).ToList();

            foreach (var x in despesas)
            {
                //83 - Detalhamento de Despesas
                linha = x.Registro;
                linha += x.Quadro.ToString();
                linha += x.Item.ToString().PadLeft(3, zero);
                linha += FormatHelper.FormataDecimal(x.Valor);
                sb.AppendLine(linha);
            }
        }
        /// <summary>
        /// Counts one for each of Contador and Contribuinte plus every list entry. This matches the
        /// lines the builders wrote, since each builder writes one line per entry.
        /// </summary>
        private void GeraRegistroEncerramento(Dime dime)
        {
            int quantidade = 0;

            if (dime.Contador != null)
                quantidade++;

            if (dime.Contribuinte != null)
                quantidade++;

            if (dime.listValoresEntrada != null)
                quantidade += dime.listValoresEntrada.Count;

            if (dime.listValoresSaida != null)
                quantidade += dime.listValoresSaida.Count;

            if (dime.listResumoValores != null)
                quantidade += dime.listResumoValores.Count;

            if (dime.listResumoApuracaoDebitos != null)
                quantidade += dime.listResumoApuracaoDebitos.Count;

            if (dime.listResumoApuracaoCreditos != null)
                quantidade += dime.listResumoApuracaoCreditos.Count;

            if (dime.listCalculoImposto != null)
                quantidade += dime.listCalculoImposto.Count;

            if (dime.listCreditosAutorizacoesEspeciais != null)
                quantidade += dime.listCreditosAutorizacoesEspeciais.Count;

            if (dime.listEntradasUnidadeFederacao != null)
                quantidade += dime.listEntradasUnidadeFederacao.Count;

            if (dime.listSaidasUnidadeFederacao != null)
                quantidade += dime.listSaidasUnidadeFederacao.Count;

            if (dime.listResumoInventarioReceitaBruta != null)
                quantidade += dime.listResumoInventarioReceitaBruta.Count;

            if (dime.listAtivo != null)
                quantidade += dime.listAtivo.Count;

            if (dime.listPassivo != null)
                quantidade += dime.listPassivo.Count;

            if (dime.listDemonstracaoResultado != null)
                quantidade += dime.listDemonstracaoResultado.Count;

            if (dime.listDetalhamentoDespesas != null)
                quantidade += dime.listDetalhamentoDespesas.Count;

            // With a zero count, neither closing line is written.
            if (quantidade > 0)
            {
                // 98 - Total dos Registros do Quadro 09 a ser transmitido à SEFAZ.
                linha = "98";
                // A single space left-padded to width 2 gives two blank columns.
                linha += espaco.ToString().PadLeft(2, espaco);
                linha += quantidade.ToString().PadLeft(5, zero);
                sb.AppendLine(linha);

                // 99 - Total de Linhas do Arquivo
                linha = "99";
                linha += espaco.ToString().PadLeft(2, espaco);
                // Adds the two closing lines themselves. With Contador, Contribuinte and three
                // entries, 98 carries "00005" and 99 carries "00007".
                linha += (quantidade += 2).ToString().PadLeft(5, zero);
                // The constant "00001" follows the total on the last line.
                linha += "00001";
                sb.AppendLine(linha);
            }

        }

    }
}
