/*
 * Reads a CNAB return file in the 240- or 400-character layout to find its bank and its branch,
 * account, assignor or company identifier. The file comes either from the Finnet service or from
 * an upload. The Finnet path needs asConfiguracaoFinnet to be called first. Both paths save a copy
 * under a temporary web folder and hand a StreamReader to RetornaDados. RetornaDados takes the
 * layout and bank code from the first line and then, per bank, takes fixed-position fields from
 * the first suitable line, usually stopping there.
 */
using System.Data.Entity;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.Integracoes.Finnet;
using Jalritor.Integracoes.Finnet.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using static Jalritor.Util.UI.ArquivosHelper;
using static Jalritor.Util.UI.BancoHelper;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias
{
    public class IntegracoesBancarias
    {
        /// <summary>
        /// Stays null until asConfiguracaoFinnet is called. RetornaInformacoesArquivosCNABFinnet
        /// uses it without a check and overwrites its NomeArquivo, so the caller's instance is
        /// changed on each call.
        /// </summary>
        private Configuracao _configuracaoFinnet;

        /// <summary>
        /// Returns the same instance so the configuration can be chained straight into the Finnet
        /// read.
        /// </summary>
        public IntegracoesBancarias asConfiguracaoFinnet(Configuracao configuracao)
        {
            _configuracaoFinnet = configuracao;
            return this;
        }

        public MV_RetornosArquivos RetornaInformacoesArquivosCNABFinnet(string nomeArquivoFinnet)
        {
            MV_RetornosArquivos retornosCNAB = new MV_RetornosArquivos();
            // A null or blank name skips the download and returns an empty result with every field
            // unset.
            if (!string.IsNullOrWhiteSpace(nomeArquivoFinnet))
            {
                _configuracaoFinnet.NomeArquivo = nomeArquivoFinnet;
                var finnet = new Finnet(_configuracaoFinnet);
                // The Finnet client returns the file content as a string, which is written to disk
                // before it is parsed.
                string arquivo = finnet.ReceberArquivos();
                string caminho = "~/Arquivos/Temp/Finnet/";
                // The name SalvarArquivo returns, rather than nomeArquivoFinnet, is used both to
                // build the path read next and as NomeArquivo in the result.
                var nomeArquivo = SalvarArquivo(arquivo, caminho, nomeArquivoFinnet, string.Empty);
                // MapPath goes through HttpContext.Current, so this method only works inside a web
                // request.
                string caminhoCompletoArquivo = System.IO.Path.Combine(System.Web.HttpContext.Current.Request.MapPath(caminho), nomeArquivo);
                // RetornaDados disposes this reader, which closes the saved file.
                retornosCNAB = RetornaDados(new System.IO.StreamReader(caminhoCompletoArquivo));
                retornosCNAB.NomeArquivo = nomeArquivo;
            }
            return retornosCNAB;
        }

        /// <summary>
        /// Unlike the Finnet path, parsing reads the posted stream itself; the saved copy only
        /// supplies NomeArquivo.
        /// </summary>
        public MV_RetornosArquivos RetornaInformacoesArquivosCNAB(Arquivo arquivo)
        {
            var retornosCNAB = new MV_RetornosArquivos();

            // A posted file with a null InputStream yields an empty result.
            if (arquivo.ArquivoPostado.InputStream != null)
            {

                var  nomeArquivo = SalvarArquivo(arquivo.ArquivoPostado, "~/Arquivos/Temp/", "");
                retornosCNAB = RetornaDados(new System.IO.StreamReader(arquivo.ArquivoPostado.InputStream));
                retornosCNAB.NomeArquivo = nomeArquivo;
            }

            return retornosCNAB;
        }
        
        /// <summary>
        /// The using block disposes the reader, which also closes the stream under it, including an
        /// uploaded file's InputStream.
        /// </summary>
        private MV_RetornosArquivos RetornaDados(System.IO.StreamReader arquivo)
        {
            var retornosCNAB = new MV_RetornosArquivos();
            // Zero means the bank is not known yet, so the detection block below runs again on
            // each line until it yields a non-zero code.
            var codigoBancoRetornado = 0;
            // The first line always overwrites this, so the starting value has no effect.
            var tamanhoArquivoCNAB = 240;
            // Each bank case clears this once it has its fields; a case that never clears it makes
            // the loop read to the end of the file.
            var continuaLeiturarCNAB = true;

            using (var sr = arquivo)
            {
                while (sr.BaseStream.CanRead & continuaLeiturarCNAB)
                {
                    var linha = sr.ReadLine();

                    if (linha == null)
                    {
                        break;
                    }

                    // Layout depends on line length alone: exactly 240 characters means the 240
                    // layout, and any other length, such as 400 or 241 with a trailing space, is
                    // treated as the 400 layout.
                    if (codigoBancoRetornado == 0)
                    {
                        if (linha.Length == 240)
                        {
                            // arquivo posiciona o codigo banco nas 3 primeiras posições
                            tamanhoArquivoCNAB = 240;
                            codigoBancoRetornado = TextoHelper.Substring(linha, 0, 3).Int();
                        }
                        else
                        {
                            // arquivo posiciona o codigo banco nas posições 76,77 e 78
                            tamanhoArquivoCNAB = 400;
                            codigoBancoRetornado = TextoHelper.Substring(linha, 76, 3).Int();
                        }

                        // An unmatched code is still stored; with no case below, the loop reads
                        // every line and returns only the bank number and description.
                        retornosCNAB.NumeroBanco = codigoBancoRetornado;
                        retornosCNAB.BancoArquivo = RetornaDescricaoBancoEnumerado(codigoBancoRetornado);
                    }

                    // In cases that break before clearing continuaLeiturarCNAB, break leaves only
                    // the switch, so the next line is tried with the same bank.
                    switch (PegaCodigoBancoEnumerado(codigoBancoRetornado))
                    {
                        case NumeroBanco.BCONTANDERBRASIL:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 53, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 59, 12);
                            }
                            else
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 26, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 31, 8);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.CAIXAECONOMICAFEDERAL:
                            // Here and in the other cases with only a 240 branch, a 400-layout
                            // file stops after its first line with no branch or account set.
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BCOBRADESCO:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 32, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 37, 9);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.COOPCENTRALAILOS:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 54, 3);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BCOCOOPERATIVOSICREDI:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 53, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 59, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BANCOOB:
                            // Sicoob (Bancoob, code 756): the 240 layout gives branch and
                            // account, the 400 layout the account alone.
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);

                            }
                            else
                            {
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 102, 10);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // In the 400 layout this case never clears the flag, so each line starting
                        // with 1 overwrites Agencia and Conta and the last such line wins; a
                        // 240-layout file stops at once with nothing set.
                        case NumeroBanco.Afubra:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() == 1)
                                {
                                    retornosCNAB.Agencia = TextoHelper.Substring(linha, 24, 5);
                                    retornosCNAB.Conta = TextoHelper.Substring(linha, 29, 7);
                                }
                            }
                            else
                            {
                                continuaLeiturarCNAB = false;
                            }
                            break;
                        case NumeroBanco.BCODOESTADODORS:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                // This bank fills Cedente instead of Conta.
                                retornosCNAB.Cedente = TextoHelper.Substring(linha, 58, 6);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.Americanas:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // Two banks share one layout. In the 400 layout, lines whose first
                        // character is not 1 are skipped, so a first line starting with 0 is
                        // passed over and the first line starting with 1 supplies the fields.
                        case NumeroBanco.UNICRED:
                        case NumeroBanco.Inbank:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            else
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 24, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 29, 7);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.Considera:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                // In the 240 layout only a line with T at offset 13 gives the
                                // branch; continue reads the next line without clearing the flag.
                                // A 400-layout file stops on its first line with nothing set.
                                if (TextoHelper.Substring(linha, 13, 1) == "T")
                                    retornosCNAB.Agencia = TextoHelper.Substring(linha, 99, 5);
                                else
                                    continue;
                            }

                            continuaLeiturarCNAB = false;
                            break;
                         // A 240-layout file stops at once with nothing set; the 400 layout waits
                         // for a line starting with 1.
                         case NumeroBanco.Cora:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 24, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 29, 7);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BANCOORIGINAL:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 25, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 29, 7);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // Both layouts are read here, each with its own offsets and lengths.
                        case NumeroBanco.BANCOTOPAZIO:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 53, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 65, 5);
                            }
                            else
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 26, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 32, 5);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BCOBS2:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                // Cedente is read from every line before the first-character
                                // check, so it ends up holding the value from the same line that
                                // supplies Agencia.
                                retornosCNAB.Cedente = TextoHelper.Substring(linha, 38, 12);
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 168, 5);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.CaixaAZComercial:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BCOC6:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            else
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 26, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 31, 9);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BANCOINTER:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 25, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 30, 7);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BCOFRA:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.BCODAYCOVAL:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // Only the branch is read in this layout; Conta stays unset.
                        case NumeroBanco.BCOWOORIBANKDOBRASIL:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 168, 4);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // Only the branch and Cedente are read, and only in the 400 layout.
                        case NumeroBanco.BancoDoEstadoDoParanaSisbrHsbc:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 26, 4);
                                retornosCNAB.Cedente = TextoHelper.Substring(linha, 31, 8);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        case NumeroBanco.KIRTONBANK:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 168, 4);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // Only IDEmpresa is filled for this bank, and only in the 400 layout.
                        case NumeroBanco.BCORODOBENS:
                            if (tamanhoArquivoCNAB == 400)
                            {
                                retornosCNAB.IDEmpresa = TextoHelper.Substring(linha, 26, 20);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // The 400 layout fills only Cedente, taken from the first line.
                        case NumeroBanco.ITAUUNIBANCO:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 53, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 59, 12);
                            }
                            else
                                retornosCNAB.Cedente = TextoHelper.Substring(linha, 26, 5);
                            continuaLeiturarCNAB = false;
                            break;
                        // The 240 layout reads the first line; the 400 layout waits for a line
                        // starting with 1 and uses different offsets.
                        case NumeroBanco.BCOABCBRASIL:
                            if (tamanhoArquivoCNAB == 240)
                            {
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 52, 5);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 58, 12);
                            }
                            else
                            {
                                if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                    break;
                                retornosCNAB.Agencia = TextoHelper.Substring(linha, 17, 4);
                                retornosCNAB.Conta = TextoHelper.Substring(linha, 22, 8);
                            }
                            continuaLeiturarCNAB = false;
                            break;
                        // This is the only case with no layout check: the same offsets apply to
                        // both lengths, and lines are skipped until one starts with 1.
                        case NumeroBanco.PAGSEGURO:
                            if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                                break;
                            retornosCNAB.Agencia = TextoHelper.Substring(linha, 26, 4);
                            retornosCNAB.Conta = TextoHelper.Substring(linha, 30, 7);
                            continuaLeiturarCNAB = false;
                            break;
                    }
                }
            }

            // All four fields go through the same helper, including any that no case set.
            retornosCNAB.Agencia = FormatHelper.RemoveZerosEsquerda(retornosCNAB.Agencia);
            retornosCNAB.Conta = FormatHelper.RemoveZerosEsquerda(retornosCNAB.Conta);
            retornosCNAB.Cedente = FormatHelper.RemoveZerosEsquerda(retornosCNAB.Cedente);
            retornosCNAB.IDEmpresa = FormatHelper.RemoveZerosEsquerda(retornosCNAB.IDEmpresa);

            return retornosCNAB;
        }
    }
}
