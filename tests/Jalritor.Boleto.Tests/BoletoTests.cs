/*
 * Checks the library's boleto remittance generators (CNAB 240 and 400, by bank), its return
 * readers, Sicoob bar code and typeable line emission, discount rules, and the payment remittance
 * and return. Each test builds input in memory: slips come from NovoBoleto, return records from
 * Linha240 or Linha400, payment titles from NovoTitulo or NovaConta. Generated files are split
 * with Linhas and checked column by column. Return tests that read from disk write a temporary
 * file, load it with the bank's number, then delete it. The shared Vencimento date is both the
 * slips' due date and the date the return records carry.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Jalritor.Boleto.Cobranca;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Pagamento.Entidades;
using Xunit;

namespace Jalritor.Boleto.Tests
{
    /// <summary>
    /// Expected positions are 1-based in the layouts, while Substring takes 0-based starts:
    /// Substring(77, 8) reads columns 78 to 85.
    /// </summary>
    public class BoletoTests
    {
        /// <summary>
        /// Due date shared by every slip and return record; it reads "14072025" (DDMMYYYY) in CNAB
        /// 240 records and "140725" (DDMMYY) in CNAB 400 records.
        /// </summary>
        static readonly DateTime Vencimento = new DateTime(2025, 7, 14);

        /// <summary>
        /// Builds a filled slip for the given bank number; tests change only the fields they
        /// exercise, so every other expected value traces back to here.
        /// </summary>
        static MV_Boleto NovoBoleto(int banco)
        {
            var b = new MV_Boleto();
            // Every text field starts empty, as the rows read from the database give them.
            foreach (var p in typeof(MV_Boleto).GetProperties().Where(p => p.PropertyType == typeof(string) && p.CanWrite))
                p.SetValue(b, "");
            b.NumeroBanco = banco;
            // Agency and account are deliberately short: the layouts pad them with zeros, e.g.
            // "3069" becomes "03069" in a five-digit field.
            b.Agencia = "3069"; b.DigitoAgencia = "5"; b.Conta = "123456"; b.DigitoConta = "7";
            b.Convenio = "1234567"; b.Carteira = "17"; b.CodigoCedente = "123456";
            b.Emi_CNPJ = "12345678000195"; b.Emi_RazaoSocial = "Empresa Teste Ltda";
            b.Cli_CPFCNPJ = "12345678909"; b.Cli_NomeRazaoSocial = "Cliente Teste";
            // A 17-digit number, which Banco do Brasil layouts write as is; other banks' tests
            // replace it.
            b.NossoNumero = "12345678901234567"; b.NumeroDocumento = "NF123";
            // The document date, 14/06/2025, reappears as the issue date in several records
            // ("140625" or "14062025").
            b.DataDocumento = new DateTime(2025, 6, 14); b.DataVencimento = Vencimento;
            // 150.75 is written in cents in every record, e.g. "000000000015075" in a 15-digit
            // field.
            b.Valor = 150.75m;
            return b;
        }

        /// <summary>
        /// Splits on CRLF or LF and drops empty entries, so a trailing line break adds no record
        /// and Length counts records only.
        /// </summary>
        static string[] Linhas(string conteudo) =>
            conteudo.Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries);

        [Fact]
        public void RemessaCobrancaCnab240DoBancoDoBrasilPoeCadaCampoNaSuaPosicao()
        {
            // Bank 1 with CNAB 240; GravarArquivo = false keeps the result in memory, in Conteudo.
            var arquivo = new Cobranca.Remessa.Remessa().Gerar(new MV_RemessaBoleto
            {
                Layout = Layout.CNAB_240, TipoArquivo = TipoArquivo.Sistema, GravarArquivo = false,
                SequenciaArquivo = 7, Boletos = { NovoBoleto(1) }
            });

            var l = Linhas(arquivo.Conteudo);
            // File header, batch header, segments P and Q, batch trailer, file trailer.
            Assert.Equal(6, l.Length);
            // Every record, header and trailer included, must be exactly 240 columns.
            Assert.All(l, x => Assert.Equal(240, x.Length));
            // Bank 001, batch 0000, record type 0 (file header).
            Assert.Equal("00100000", l[0].Substring(0, 8));
            // Inscription type 2 precedes the emitter's 14-digit CNPJ at columns 19 to 32.
            Assert.Equal("2", l[0].Substring(17, 1));
            Assert.Equal("12345678000195", l[0].Substring(18, 14));
            // SequenciaArquivo 7, zero-padded to six digits at columns 158 to 163.
            Assert.Equal("000007", l[0].Substring(157, 6));
            Assert.Equal("00100011R01", l[1].Substring(0, 11));
            var p = l[2];
            // Bank 001, batch 0001, record type 3, record sequence 00001, segment P.
            Assert.Equal("0010001300001P", p.Substring(0, 14));
            // The 17-digit slip number, left-aligned in a 20-column field and filled with three
            // spaces.
            Assert.Equal("12345678901234567   ", p.Substring(37, 20));
            Assert.Equal("14072025", p.Substring(77, 8));
            Assert.Equal("000000000015075", p.Substring(85, 15));
            Assert.Equal("Q", l[3].Substring(13, 1));
            // Batch trailer is record type 5 and file trailer type 9, both at column 8.
            Assert.Equal("5", l[4].Substring(7, 1));
            Assert.Equal("9", l[5].Substring(7, 1));
            Assert.EndsWith(".CRM", arquivo.Nome);
        }

        [Fact]
        public void RemessaCobrancaCnab400DoBancoDoBrasilNumeraOsRegistrosEmOrdem()
        {
            // Bank 1 with CNAB 400: one header, one detail record and one trailer.
            var arquivo = new Cobranca.Remessa.Remessa().Gerar(new MV_RemessaBoleto
            {
                Layout = Layout.CNAB_400, TipoArquivo = TipoArquivo.Sistema, GravarArquivo = false,
                SequenciaArquivo = 3, Boletos = { NovoBoleto(1) }
            });

            var l = Linhas(arquivo.Conteudo);
            Assert.Equal(3, l.Length);
            Assert.All(l, x => Assert.Equal(400, x.Length));
            Assert.Equal("01REMESSA01COBRANCA       ", l[0].Substring(0, 26));
            var d = l[1];
            // Detail record type 7; the emitter's CNPJ follows at columns 4 to 17.
            Assert.Equal("7", d.Substring(0, 1));
            Assert.Equal("12345678000195", d.Substring(3, 14));
            Assert.Equal("12345678901234567", d.Substring(63, 17));
            // Due date as DDMMYY at columns 121 to 126, then the value in 13 digits of cents.
            Assert.Equal("140725", d.Substring(120, 6));
            Assert.Equal("0000000015075", d.Substring(126, 13));
            Assert.Equal("9", l[2].Substring(0, 1));
            // Columns 395 to 400 carry the record sequence, counting 1, 2, 3 across header, detail
            // and trailer.
            Assert.Equal(new[] { "000001", "000002", "000003" }, l.Select(x => x.Substring(394, 6)));
        }

        [Fact]
        public void RetornoCnab240DoSicoobLeLiquidacaoDosSegmentosTeU()
        {
            // A Sicoob (756) return: file header, segments T and U of one slip, then file trailer.
            // In T, the command 06 sits at 16, the slip number at 38, the document at 59, the due
            // date at 74, the value at 82 and the fee 2.50 at 199. In U, interest 1.00 sits at 18,
            // discount zero at 33, the paid 151.75 at 78, the occurrence date at 138 and the
            // credit date at 146.
            var arquivo = string.Join("\r\n",
                Linha240((1, "75600000")),
                Linha240((1, "7560001300001"), (14, "T"), (16, "06"), (38, "0000123456"), (59, "NF123"),
                      (74, "14072025"), (82, "000000000015075"), (199, "000000000000250")),
                Linha240((1, "7560001300002"), (14, "U"), (16, "06"), (18, "000000000000100"), (33, "000000000000000"),
                      (78, "000000000015175"), (138, "15072025"), (146, "16072025")),
                Linha240((1, "75699999")));

            // The stream overload takes the bank number the file must belong to; ASCII bytes give
            // one byte per column.
            var lista = new RetornoBoleto().CarregaRetorno(new MemoryStream(Encoding.ASCII.GetBytes(arquivo)), 756);

            // T and U describe the same slip, so they produce one entry holding fields from both
            // segments.
            var t = Assert.Single(lista);
            Assert.Equal("0000123456", t.NossoNumero);
            Assert.Equal("NF123", t.Numero);
            Assert.Equal(Vencimento, t.DataVencimento);
            // "000000000000250" in cents gives 2.50; likewise U's "000000000000100" gives 1.00 of
            // interest.
            Assert.Equal(2.50m, t.ValorTarifa);
            Assert.Equal(1.00m, t.ValorJuros);
            Assert.Equal(151.75m, t.ValorPago);
            Assert.Equal(TipoRetorno.Liquidacao, t.TipoRetorno);
            // The credit date comes from U's column 146, not from the occurrence date at 138.
            Assert.Equal(new DateTime(2025, 7, 16), t.DataCredito);
        }

        [Fact]
        public void RetornoDeOutroBancoEhRecusado()
        {
            // "001" at the start names Banco do Brasil; eight characters plus 232 spaces make a
            // 240-column header.
            var arquivo = Encoding.ASCII.GetBytes("00100000" + new string(' ', 232));
            // Loaded as Sicoob (756), the file is refused; Assert.Throws requires the exact type
            // Exception, not a subclass.
            var erro = Assert.Throws<Exception>(() => new RetornoBoleto().CarregaRetorno(new MemoryStream(arquivo), 756));
            // The message names the bank whose code the header carries.
            Assert.Contains("Banco do Brasil", erro.Message);
        }

        [Fact]
        public void BoletoSicoobTemCodigoDeBarrasELinhaDigitavelComSeusDigitos()
        {
            var b = NovoBoleto(756);
            // Wallet 1, agency 4133, a seven-digit cedent code and a short slip number, which the
            // emitter pads and extends with its check digit.
            b.Carteira = "1"; b.Agencia = "4133"; b.CodigoCedente = "1234567"; b.NossoNumero = "21";

            // GerarBoleto takes the slip by ref and fills NossoNumero, CodigoBarras and
            // LinhaDigitavel.
            new Cobranca.Emissao.Sicoob().GerarBoleto(ref b);

            // Nosso número: 9 digits of the number, then its check digit.
            Assert.StartsWith("000000021", b.NossoNumero);
            // The 25-digit free field is rebuilt independently: wallet (1), agency (4), "01" (2),
            // cedent code (7), slip number (8) and "001" (3). Parsing the whole generated number
            // keeps its check digit, so with a digit of 3 it is 213, written "00000213".
            string campoLivre = "1" + "4133" + "01" + "1234567" + long.Parse(b.NossoNumero).ToString("00000000") + "001";
            // Bank 756, currency 9, the four-digit due factor, the value in ten digits and the
            // free field make 43 digits; only the general check digit is left.
            string semDv = "756" + "9" + Febraban.FatorVencimento(Vencimento).ToString("0000") + "0000015075" + campoLivre;
            int dv = Febraban.Modulo11CodigoBarras(semDv);
            // The general check digit goes in as the fifth character, which gives the 44 digits
            // checked next.
            Assert.Equal(semDv.Substring(0, 4) + dv + semDv.Substring(4), b.CodigoBarras);
            Assert.Equal(44, b.CodigoBarras.Length);

            // The typeable line's three fields: bank and currency plus free-field digits 1 to 5,
            // then digits 6 to 15, then 16 to 25; each gets its own modulo-10 digit.
            string c1 = "7569" + campoLivre.Substring(0, 5), c2 = campoLivre.Substring(5, 10), c3 = campoLivre.Substring(15, 10);
            c1 += Febraban.Modulo10(c1); c2 += Febraban.Modulo10(c2); c3 += Febraban.Modulo10(c3);
            // Printed as three fields split 5.5, then the general check digit, then bar code
            // digits 6 to 19 (due factor and value).
            string esperada = string.Format("{0}.{1} {2}.{3} {4}.{5} {6} {7}",
                c1.Substring(0, 5), c1.Substring(5), c2.Substring(0, 5), c2.Substring(5), c3.Substring(0, 5), c3.Substring(5),
                dv, b.CodigoBarras.Substring(5, 14));
            Assert.Equal(esperada, b.LinhaDigitavel);
        }

        [Fact]
        public void LinhaDigitavelEhRefeitaDoCodigoDeBarrasEVoltaAEle()
        {
            // A Sicoob bar code assembled here, with its check digit worked out by the FEBRABAN rule.
            string semDv = "7569" + "1153" + "0000015075" + "1413301123456700000210001".Substring(0, 25);
            // The check digit is computed over the 43 digits and placed fifth, giving a valid
            // 44-digit bar code to convert.
            string codigo = semDv.Substring(0, 4) + Febraban.Modulo11CodigoBarras(semDv) + semDv.Substring(4);

            // The result has no dots or spaces: three fields of 10, 11 and 11 digits, then the
            // general check digit, then factor and value, 47 digits in all.
            string linha = FuncoesHelper.CalcularLinhaDigitavel(codigo);

            // Field 1 is bar code digits 1 to 4 and 20 to 24, followed by its modulo-10 digit.
            string c1 = codigo.Substring(0, 4) + codigo.Substring(19, 5);
            Assert.Equal(c1 + Febraban.Modulo10(c1), linha.Substring(0, 10));
            // After 10 + 11 + 11 digits, index 32 holds the general check digit, copied from bar
            // code position 5.
            Assert.Equal(codigo.Substring(4, 1), linha.Substring(32, 1));
            // Converting the line back must give the same bar code, so the two helpers are
            // inverses for a valid code.
            Assert.Equal(codigo, FuncoesHelper.CalcularCodigoBarras(linha));
            // A bar code whose check digit is off is refused.
            string errado = codigo.Substring(0, 4) + ((codigo[4] - '0' + 1) % 10) + codigo.Substring(5);
            // An invalid bar code gives an empty string rather than an exception.
            Assert.Equal(string.Empty, FuncoesHelper.CalcularLinhaDigitavel(errado));
        }

        [Fact]
        public void RemessaCobrancaCnab400DoBradescoPoeCadaCampoNaSuaPosicao()
        {
            // Bradesco (237) CNAB 400, with a 12-character slip number ending in a letter and a
            // CEP written with a hyphen.
            var b = NovoBoleto(237);
            b.Emitente = Emitente.Cedente;
            b.NossoNumero = "12345678901P";
            b.Cli_CEP = "90000-000";

            var arquivo = new Cobranca.Remessa.Remessa().Gerar(new MV_RemessaBoleto
            {
                Layout = Layout.CNAB_400, TipoArquivo = TipoArquivo.Sistema, GravarArquivo = false,
                SequenciaArquivo = 3, Boletos = { b }
            });

            var l = Linhas(arquivo.Conteudo);
            Assert.Equal(3, l.Length);
            Assert.All(l, x => Assert.Equal(400, x.Length));
            var h = l[0];
            Assert.Equal("01REMESSA01COBRANCA       ", h.Substring(0, 26));
            // The cedent code "123456", right-aligned and zero-filled in the 20-digit company code
            // at columns 27 to 46.
            Assert.Equal("00000000000000123456", h.Substring(26, 20));
            Assert.Equal("EMPRESA TESTE LTDA", h.Substring(46, 30).TrimEnd().ToUpper());
            Assert.Equal("237BRADESCO       ", h.Substring(76, 18));
            // "MX" followed by SequenciaArquivo 3 in seven digits, at columns 109 to 117.
            Assert.Equal("MX0000003", h.Substring(108, 9));
            var d = l[1];
            Assert.Equal("1", d.Substring(0, 1));
            // Company id: zero, wallet (3), agency (5), account (7) and its digit.
            Assert.Equal("0" + "017" + "03069" + "0123456" + "7", d.Substring(20, 17));
            Assert.Equal("NF123", d.Substring(37, 25).TrimEnd());
            // The slip number is copied unchanged, letter included, at columns 71 to 82.
            Assert.Equal("12345678901P", d.Substring(70, 12));
            Assert.Equal("01", d.Substring(108, 2));
            Assert.Equal("NF123     ", d.Substring(110, 10));
            Assert.Equal("140725", d.Substring(120, 6));
            Assert.Equal("0000000015075", d.Substring(126, 13));
            // Columns 148 to 156 hold "01", "N" and the document date 14/06/25 as DDMMYY.
            Assert.Equal("01N140625", d.Substring(147, 9));
            // The payer's inscription type, then the eleven-digit CPF zero-filled to 14 digits.
            Assert.Equal("01" + "00012345678909", d.Substring(218, 16));
            Assert.Equal("CLIENTE TESTE", d.Substring(234, 40).TrimEnd());
            // The hyphen is dropped from "90000-000", leaving eight digits at columns 327 to 334.
            Assert.Equal("90000000", d.Substring(326, 8));
            Assert.Equal("9", l[2].Substring(0, 1));
            Assert.Equal(new[] { "000001", "000002", "000003" }, l.Select(x => x.Substring(394, 6)));
        }

        [Fact]
        public void RemessaCobrancaCnab240DoSicrediPoeCadaCampoDoSegmentoPNaSuaPosicao()
        {
            // Sicredi (748) CNAB 240, with a nine-digit slip number.
            var b = NovoBoleto(748);
            b.Emitente = Emitente.Cedente;
            b.NossoNumero = "251000017";
            // Interest code 1 (value per day) turns the monthly percentage into money: 2% of 150.75.
            b.CodigoJurosMora = 1; b.JurosMora = 2m;

            var arquivo = new Cobranca.Remessa.Remessa().Gerar(new MV_RemessaBoleto
            {
                Layout = Layout.CNAB_240, TipoArquivo = TipoArquivo.Sistema, GravarArquivo = false,
                SequenciaArquivo = 4, Boletos = { b }
            });

            var l = Linhas(arquivo.Conteudo);
            // File header, batch header, segments P and Q, batch trailer, file trailer.
            Assert.Equal(6, l.Length);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            Assert.Equal("74800000", l[0].Substring(0, 8));
            Assert.Equal("74800011", l[1].Substring(0, 8));
            var p = l[2];
            // After the segment letter, column 15 is blank and the movement code 01 follows at 16
            // and 17.
            Assert.Equal("7480001300001P 01", p.Substring(0, 17));
            // Agency in 5 digits, its digit, account in 12 digits, its digit: "3069" and "123456"
            // are zero-padded.
            Assert.Equal("03069" + "5" + "000000123456" + "7", p.Substring(17, 19));
            Assert.Equal("251000017           ", p.Substring(37, 20));
            Assert.Equal("NF123          ", p.Substring(62, 15));
            Assert.Equal("14072025", p.Substring(77, 8));
            Assert.Equal("000000000015075", p.Substring(85, 15));
            // Issue date at 110 to 117, interest code at 118, and the interest amount at 127 to
            // 141.
            Assert.Equal("14062025", p.Substring(109, 8));
            Assert.Equal("1", p.Substring(117, 1));
            // 2% of 150.75 is 3.015, written as 3.02 in cents.
            Assert.Equal("000000000000302", p.Substring(126, 15));
            // Segment Q: the payer's CPF (type 1) in 15 digits, then the name.
            Assert.Equal("7480001300002Q", l[3].Substring(0, 14));
            Assert.Equal("1" + "000012345678909", l[3].Substring(17, 16));
            Assert.Equal("CLIENTE TESTE", l[3].Substring(33, 40).TrimEnd().ToUpper());
            Assert.Equal("5", l[4].Substring(7, 1));
            Assert.Equal("9", l[5].Substring(7, 1));
        }

        /// <summary>
        /// Generates a one-slip remittance with sequence 5, in memory, and returns its records;
        /// index 2 is segment P in CNAB 240 and index 1 is the detail in CNAB 400.
        /// </summary>
        static string[] Remessa(Layout layout, MV_Boleto boleto) => Linhas(new Cobranca.Remessa.Remessa().Gerar(new MV_RemessaBoleto
        {
            Layout = layout, TipoArquivo = TipoArquivo.Sistema, GravarArquivo = false, SequenciaArquivo = 5, Boletos = { boleto }
        }).Conteudo);

        [Fact]
        public void SegmentoPComDescontoTem240ColunasEOValorDoCodigo()
        {
            // ABC Brasil and Ailos take the general discount table (codes 1 to 5); Banco do
            // Nordeste's table gives code 5, a daily percentage.
            var abc = NovoBoleto(246);
            // ABC (246): code 2 with a 2% punctuality discount.
            abc.Carteira = "0017"; abc.CodigoDesconto = 2; abc.DescontoPontualidadePercentual = 2m;
            var ailos = NovoBoleto(85);
            ailos.CodigoDesconto = 3; ailos.DescontoAntecipacao = 3m;
            var nordeste = NovoBoleto(4);
            nordeste.CodigoDesconto = 5; nordeste.DescontoAntecipacao = 3m;

            var l = Remessa(Layout.CNAB_240, abc);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            // ABC's layout: simple collection, the two-column field 60-61, book-entry.
            Assert.Equal("1012", l[2].Substring(58, 4));
            // ABC's discount block starts at column 144, two columns later than the other two
            // banks' (142); the 2% is written as 2.00.
            Assert.Equal("2" + "14072025" + "000000000000200", l[2].Substring(143, 24));
            l = Remessa(Layout.CNAB_240, ailos);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            // 3% a month of 150.75 over 30 days: 0.15 a day.
            Assert.Equal("3" + "14072025" + "000000000000015", l[2].Substring(141, 24));
            l = Remessa(Layout.CNAB_240, nordeste);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            // Code 5 gives 0.10, which matches 3 spread over 30 days.
            Assert.Equal("5" + "14072025" + "000000000000010", l[2].Substring(141, 24));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(10)]
        public void RemessaCobrancaCnab240DoSofisaTem240ColunasComQualquerBancoVinculado(int bancoVinculado)
        {
            var b = NovoBoleto(637);
            // Runs once with no linked bank (0) and once with 10; both runs must keep every record
            // at 240 columns.
            b.Carteira = "1"; b.BancoVinculado = bancoVinculado;

            var l = Remessa(Layout.CNAB_240, b);
            Assert.Equal(6, l.Length);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            // Segment P: the document number at 63-77, then the due date.
            Assert.Equal("NF123          " + "14072025", l[2].Substring(62, 23));
            // Segment Q: the slip's number at 213-232.
            Assert.Equal("12345678901234567   ", l[3].Substring(212, 20));
        }

        [Fact]
        public void RemessaCobrancaCnab240DoBradescoEscreveOsJurosDoCodigo1EmValorPorDia()
        {
            // Interest code 1 (value per day): 2% of 150.75 is 3.02 a day, as the slip prints it.
            var b = NovoBoleto(237);
            // Bradesco (237) CNAB 240 with interest code 1 and a 2% rate.
            b.CodigoJurosMora = 1; b.JurosMora = 2m;

            var p = Remessa(Layout.CNAB_240, b)[2];
            Assert.Equal(240, p.Length);
            // Interest code at 118, a zero date at 119 to 126, then 3.02 in 15 digits at 127 to
            // 141.
            Assert.Equal("1" + "00000000" + "000000000000302", p.Substring(117, 24));
            // The slip keeps its 2% rate; the amount exists only in the file.
            Assert.Equal(2m, b.JurosMora);
        }

        [Fact]
        public void RemessaCobrancaCnab400DoBancoDoBrasilIdentificaOEmitenteESuaConta()
        {
            // A company issuing to a person (CPF), with a six-digit account.
            var d = Remessa(Layout.CNAB_400, NovoBoleto(1))[1];
            // Columns 2 to 31: inscription type "02", the CNPJ, agency 3069 and its digit, account
            // zero-padded to eight digits and its digit.
            Assert.Equal("02" + "12345678000195" + "3069" + "5" + "00123456" + "7", d.Substring(1, 30));
        }

        [Fact]
        public void RemessaCobrancaCnab400DoSicoobLevaSoOsDigitosDoCep()
        {
            var b = NovoBoleto(756);
            // Sicoob (756) CNAB 400 with a hyphenated CEP, which must still leave every record at
            // 400 columns.
            b.Cli_CEP = "90000-123";
            var l = Remessa(Layout.CNAB_400, b);
            Assert.All(l, x => Assert.Equal(400, x.Length));
            Assert.Equal("90000123", l[1].Substring(326, 8));
        }

        [Fact]
        public void RemessaCobrancaCnab400DoSisprimeCompletaONossoNumeroCurto()
        {
            // Sisprime (84): a seven-digit slip number, and the same number already padded to
            // eleven.
            var curto = NovoBoleto(84);
            curto.NossoNumero = "1234567";
            var completo = NovoBoleto(84);
            completo.NossoNumero = "00001234567";

            var d = Remessa(Layout.CNAB_400, curto)[1];
            Assert.Equal(400, d.Length);
            // The number and its check digit are those of the number padded to 11 digits.
            Assert.Equal("00001234567", d.Substring(70, 11));
            // Twelve columns, the number and its check digit, must match the padded slip's, so the
            // digit is computed over the padded number.
            Assert.Equal(Remessa(Layout.CNAB_400, completo)[1].Substring(70, 12), d.Substring(70, 12));
        }

        [Fact]
        public void RemessaCobrancaCnab400DoSicrediRepeteOsJurosNoRegistroDeAbatimento()
        {
            // Interest code 1: 2% of 150.75 is 3.02 a day, in the slip's record and in the
            // rebate record (movement 04) that follows it.
            var b = NovoBoleto(748);
            // A 10.00 rebate makes the generator add a rebate record after the slip's detail.
            b.CodigoJurosMora = 1; b.JurosMora = 2m; b.ValorAbatimento = 10m;

            var l = Remessa(Layout.CNAB_400, b);
            // Header, detail, rebate record and trailer.
            Assert.Equal(4, l.Length);
            Assert.All(l, x => Assert.Equal(400, x.Length));
            Assert.Equal("04", l[2].Substring(108, 2));
            // Both records carry the 3.02 interest at columns 161 to 173.
            Assert.Equal("0000000000302", l[1].Substring(160, 13));
            Assert.Equal("0000000000302", l[2].Substring(160, 13));
            Assert.Equal(2m, b.JurosMora);
        }

        [Theory]
        [InlineData(341, Layout.CNAB_240, 2)]
        [InlineData(341, Layout.CNAB_400, 1)]
        [InlineData(637, Layout.CNAB_240, 2)]
        [InlineData(4, Layout.CNAB_240, 2)]
        [InlineData(85, Layout.CNAB_240, 2)]
        [InlineData(104, Layout.CNAB_240, 2)]
        [InlineData(136, Layout.CNAB_240, 2)]
        [InlineData(246, Layout.CNAB_240, 2)]
        [InlineData(422, Layout.CNAB_240, 2)]
        [InlineData(604, Layout.CNAB_240, 2)]
        [InlineData(748, Layout.CNAB_240, 2)]
        [InlineData(756, Layout.CNAB_240, 2)]
        public void RemessaGeradaDuasVezesEscreveOsMesmosJurosEOBoletoGuardaATaxa(int banco, Layout layout, int detalhe)
        {
            // Interest code 1: the slip's rate is turned into an amount in the file only (Caixa in
            // its SIGCB layout).
            var b = NovoBoleto(banco);
            // CaixaLayout only matters for Caixa (104); the other banks' runs ignore it.
            b.CodigoJurosMora = 1; b.JurosMora = 2m; b.CaixaLayout = CaixaLayout.SIGCB;

            // Detail index 2 is segment P in CNAB 240 and index 1 is the detail in CNAB 400.
            var primeira = Remessa(layout, b)[detalhe];
            // A second run on the same slip must write the same record, so the rate-to-amount
            // conversion does not build on its own earlier result.
            Assert.Equal(primeira, Remessa(layout, b)[detalhe]);
            Assert.Equal(2m, b.JurosMora);
        }

        /// <summary>
        /// Builds a return record of 240 spaces and writes each field at its 1-based column. Remove
        /// followed by Insert keeps the length at 240; a field that runs past column 240 makes
        /// Remove throw.
        /// </summary>
        static string Linha240(params (int pos, string valor)[] campos)
        {
            // Spaces leave unset text fields blank for the readers.
            var sb = new StringBuilder(new string(' ', 240));
            foreach (var c in campos) { sb.Remove(c.pos - 1, c.valor.Length); sb.Insert(c.pos - 1, c.valor); }
            return sb.ToString();
        }

        /// <summary>
        /// Same as Linha240 but 400 columns filled with '0', so unset numeric fields, such as a
        /// credit date, read as zeros.
        /// </summary>
        static string Linha400(params (int pos, string valor)[] campos)
        {
            var sb = new StringBuilder(new string('0', 400));
            foreach (var c in campos) { sb.Remove(c.pos - 1, c.valor.Length); sb.Insert(c.pos - 1, c.valor); }
            return sb.ToString();
        }

        [Fact]
        public void RetornoCnab400DoBancoDoBrasilBaixaSoOsTitulosLiquidados()
        {
            // The reader takes the file's path through DiretorioArquivo, so the records go to a
            // temporary file first.
            string caminho = Path.GetTempFileName();
            File.WriteAllLines(caminho, new[]
            {
                Linha400((1, "02RETORNO01COBRANCA")),
                // Settled (command 06): paid on 15/07/25, credited on 16/07/25, fee 2.50, interest 1.00.
                Linha400((1, "7"), (64, "12345670000000123"), (109, "06"), (111, "150725"), (117, "NF123     "),
                         (147, "140725"), (153, "0000000015075"), (176, "160725"), (182, "0000250"),
                         (254, "0000000015175"), (267, "0000000000100")),
                // Entry confirmed (command 02): listed, but not written off.
                Linha400((1, "7"), (64, "12345670000000124"), (109, "02"), (111, "100725"), (117, "NF124     "),
                         (147, "140825"), (153, "0000000020000"), (182, "0000120")),
                Linha400((1, "9"))
            });

            var lista = new Cobranca.Retorno.Retorno().CarregarRetorno(new Cobranca.Retorno.Entidades.MV_FiltrosParametros
            {
                TipoRetorno = Cobranca.Retorno.TipoRetorno.Arquivo, NumeroBanco = 1, DiretorioArquivo = caminho
            });
            // Deleted as soon as loading returns; the assertions use only the list in memory.
            File.Delete(caminho);

            // The trailer gives no entry; both details are listed, in file order, whatever their
            // command.
            Assert.Equal(2, lista.Count);
            var pago = lista[0];
            Assert.Equal("12345670000000123", pago.NossoNumero);
            Assert.Equal("NF123", pago.Numero);
            Assert.Equal(150.75m, pago.Valor);
            Assert.Equal(Vencimento, pago.DataVencimento);
            Assert.Equal(1.00m, pago.Juros);
            Assert.Equal(2.50m, pago.ValorTarifa);
            Assert.True(pago.Baixa);
            Assert.Equal(151.75m, pago.ValorPago);
            // Settlement text here is "Liquidação", spelled with its accents.
            Assert.Equal("Liquidação", pago.TipoRetorno);
            Assert.Equal(new DateTime(2025, 7, 15), pago.DataPagamento);
            Assert.Equal(new DateTime(2025, 7, 16), pago.DataCredito);
            var entrada = lista[1];
            Assert.Equal("02", entrada.OcorrenciaCodigoRetorno);
            Assert.False(entrada.Baixa);
            // A record that is not a settlement gets no payment date, though its fee 1.20 is still
            // read.
            Assert.Null(entrada.DataPagamento);
            Assert.Equal(1.20m, entrada.ValorTarifa);
        }

        [Theory]
        [InlineData(237)]
        [InlineData(274)]
        [InlineData(329)]
        [InlineData(336)]
        [InlineData(460)]
        public void RetornoCnab400SemDataDeCreditoCreditaNaDataDaOcorrencia(int banco)
        {
            string caminho = Path.GetTempFileName();
            // Settled (command 06) on 15/07/25; the credit date field (296-301) is all zeros.
            File.WriteAllLines(caminho, new[]
            {
                Linha400((1, "02RETORNO01COBRANCA")),
                Linha400((1, "1"), (71, "000000000123"), (109, "06"), (111, "150725"), (117, "NF123     "),
                         (147, "140725"), (153, "0000000015075"), (254, "0000000015075")),
                Linha400((1, "9"))
            });

            var lista = new Cobranca.Retorno.Retorno().CarregarRetorno(new Cobranca.Retorno.Entidades.MV_FiltrosParametros
            {
                TipoRetorno = Cobranca.Retorno.TipoRetorno.Arquivo, NumeroBanco = banco, DiretorioArquivo = caminho
            });
            File.Delete(caminho);

            var pago = Assert.Single(lista);
            Assert.True(pago.Baixa);
            // With no credit date, both the credit and the fee date fall back to the occurrence
            // date 15/07/25.
            Assert.Equal(new DateTime(2025, 7, 15), pago.DataCredito);
            Assert.Equal(new DateTime(2025, 7, 15), pago.DataTarifa);
        }

        [Theory]
        [InlineData(237)]
        [InlineData(748)]
        public void RetornoCnab240LeJurosEDescontoDoSegmentoUComDuasDecimais(int banco)
        {
            string caminho = Path.GetTempFileName();
            // Segment U: interest 1.50 (18-32) and discount 0.75 (33-47).
            File.WriteAllLines(caminho, new[]
            {
                Linha240((1, banco + "00000")),
                Linha240((1, banco + "0001300001"), (14, "T"), (16, "06"), (38, "0000123456"), (59, "NF123"),
                      (74, "14072025"), (82, "000000000015075")),
                Linha240((1, banco + "0001300002"), (14, "U"), (16, "06"), (18, "000000000000150"), (33, "000000000000075"),
                      (78, "000000000015150"), (138, "15072025"), (146, "16072025")),
                Linha240((1, banco + "99999"))
            });

            var lista = new Cobranca.Retorno.Retorno().CarregarRetorno(new Cobranca.Retorno.Entidades.MV_FiltrosParametros
            {
                TipoRetorno = Cobranca.Retorno.TipoRetorno.Arquivo, NumeroBanco = banco, DiretorioArquivo = caminho
            });
            File.Delete(caminho);

            // "000000000000150" in cents gives 1.50 and "000000000000075" gives 0.75.
            Assert.Equal(1.50m, lista[0].Juros);
            Assert.Equal(0.75m, lista[0].Desconto);
        }

        [Fact]
        public void RetornoCnab240DoBanrisulDaAoTituloLiquidadoOSeuTipoDeRetorno()
        {
            // Local builders for Banrisul (041) segments: T carries the command and slip number, U
            // the paid value and dates; the record sequence columns stay blank.
            string T(string codigo, string nossoNumero) =>
                Linha240((1, "04100013"), (14, "T"), (16, codigo), (38, nossoNumero), (74, "14072025"), (82, "000000000015075"));
            string U(string codigo) =>
                Linha240((1, "04100013"), (14, "U"), (16, codigo), (78, "000000000015075"), (138, "15072025"), (146, "16072025"));
            // Three slips: 111 settled and followed by a second T with command 28, 222 settled,
            // and 333 only confirmed.
            string caminho = Path.GetTempFileName();
            // Slip 1 settled and followed by its code-28 fee line; slip 2 settled and followed by
            // slip 3, whose entry is confirmed (02).
            File.WriteAllLines(caminho, new[]
            {
                Linha240((1, "04100000")),
                T("06", "111"), U("06"), T("28", "111"),
                T("06", "222"), U("06"),
                T("02", "333"), U("02"),
                Linha240((1, "04199999"))
            });

            var lista = new Cobranca.Retorno.Retorno().CarregarRetorno(new Cobranca.Retorno.Entidades.MV_FiltrosParametros
            {
                TipoRetorno = Cobranca.Retorno.TipoRetorno.Arquivo, NumeroBanco = 41, DiretorioArquivo = caminho
            });
            File.Delete(caminho);

            // Tarifa marks the fee entry, so each settled slip must have exactly one non-fee
            // entry, and both carry "Liquidacao" even with the code-28 line or another slip's
            // records following.
            Assert.Equal("Liquidacao", lista.Single(t => t.NossoNumero == "111" && !t.Tarifa).TipoRetorno);
            Assert.Equal("Liquidacao", lista.Single(t => t.NossoNumero == "222" && !t.Tarifa).TipoRetorno);
        }

        [Fact]
        public void RetornoCnab400DoDaycovalCreditaNaDataDeCreditoDoArquivo()
        {
            // Daycoval (707) CNAB 400, with the slip number at 63 and a credit date set at 296 to
            // 301.
            string caminho = Path.GetTempFileName();
            // Settled (command 06) on 15/07/25 and credited on 16/07/25 (296-301).
            File.WriteAllLines(caminho, new[]
            {
                Linha400((1, "02RETORNO01COBRANCA")),
                Linha400((1, "1"), (63, "00000000123"), (109, "06"), (111, "150725"), (117, "NF123     "),
                         (147, "140725"), (153, "0000000015075"), (254, "0000000015075"), (296, "160725")),
                Linha400((1, "9"))
            });

            var lista = new Cobranca.Retorno.Retorno().CarregarRetorno(new Cobranca.Retorno.Entidades.MV_FiltrosParametros
            {
                TipoRetorno = Cobranca.Retorno.TipoRetorno.Arquivo, NumeroBanco = 707, DiretorioArquivo = caminho
            });
            File.Delete(caminho);

            var pago = Assert.Single(lista);
            Assert.True(pago.Baixa);
            // The credit date 16/07/25 is read from the file; the fee date follows the credit
            // date, not the occurrence date.
            Assert.Equal(new DateTime(2025, 7, 16), pago.DataCredito);
            Assert.Equal(new DateTime(2025, 7, 16), pago.DataTarifa);
        }

        [Fact]
        public void CodigosDeLiquidacaoCadastradosComEspacoDepoisDaVirgula()
        {
            // Codes entered by the user, with spaces after the commas and a one-digit code.
            var codigos = Cobranca.Retorno.Arquivos.Arquivos.RetornaCodigosLiquidacao("06, 9, 17");

            // Each code is trimmed and padded to two digits ("9" becomes "09"), and the same list
            // serves both layouts.
            Assert.Equal(new[] { "06", "09", "17" }, codigos.CodigosLiquidacao400);
            Assert.Equal(new[] { "06", "09", "17" }, codigos.CodigosLiquidacao240);
        }

        [Fact]
        public void NossoNumeroAlemDoLimiteDeUmIntEhMantido()
        {
            var caixa = NovoBoleto(104);
            // 12345678901 is larger than 2147483647, the largest int, so the number must not pass
            // through an int.
            caixa.Carteira = "14"; caixa.NossoNumero = "12345678901";
            new Cobranca.Emissao.Caixa().GerarBoleto(ref caixa);
            // Wallet, then the number in 15 digits, then its check digit.
            Assert.Equal("14" + "000012345678901", caixa.NossoNumero.Substring(0, 17));

            var bradesco = NovoBoleto(237);
            bradesco.Carteira = "09"; bradesco.NossoNumero = "12345678901";
            new Cobranca.Emissao.Bradesco().GerarBoleto(ref bradesco);
            // The number in 11 digits, then its check digit.
            Assert.Equal("12345678901", bradesco.NossoNumero.Substring(0, 11));
        }

        [Fact]
        public void RetornoDeBancoSemLeitorEhRecusado()
        {
            // 999 has no return reader; the path names no real file, and the test checks only the
            // message.
            var filtros = new Cobranca.Retorno.Entidades.MV_FiltrosParametros
            {
                TipoRetorno = Cobranca.Retorno.TipoRetorno.Arquivo, NumeroBanco = 999, DiretorioArquivo = "nenhum.ret"
            };
            var erro = Assert.ThrowsAny<Exception>(() => new Cobranca.Retorno.Retorno().CarregarRetorno(filtros));
            Assert.Contains("Banco não habilitado", erro.Message);
        }

        [Fact]
        public void DescontoSegueATabelaDoBancoAchadoPeloNumero()
        {
            // The bank comes from its number, as the remittance screen looks it up.
            var bb = new ParametrosCalculaDesconto
            {
                CodigoBanco = Util.UI.BancoHelper.PegaCodigoBancoEnumerado(1), Layout = Layout.CNAB_400,
                ValorBoleto = 250m, DescontoBanco = 4m, TipoDescontoPadrao = TiposDesconto.PontualidadeValor
            };
            // Banco do Brasil CNAB 400 with a 4% bank discount on 250.00 as a punctuality value:
            // code 1 and 10.00.
            var r = new FuncoesDesconto().CalculaDesconto(bb);
            Assert.Equal(1, r.CodigoDesconto);
            Assert.Equal(10.00m, r.DescontoPontualidadeValor);
            // The message starts with the amount in reais.
            Assert.StartsWith("Desconto de R$ 10", r.MensagemDesconto);

            // Santander's 400 layout takes no discount: the asked value is dropped and none is given.
            var santander = new ParametrosCalculaDesconto
            {
                CodigoBanco = Util.UI.BancoHelper.PegaCodigoBancoEnumerado(33), Layout = Layout.CNAB_400,
                ValorBoleto = 250m, DescontoPontualidadeValor = 5m
            };
            // Santander (33) CNAB 400: the asked 5.00 is cleared in both the result and the
            // parameters passed in, the code is 0 and no message is set.
            r = new FuncoesDesconto().CalculaDesconto(santander);
            Assert.Equal(0, r.CodigoDesconto);
            Assert.Equal(0m, r.DescontoPontualidadeValor);
            Assert.Equal(0m, santander.DescontoPontualidadeValor);
            Assert.Null(r.MensagemDesconto);
        }

        /// <summary>
        /// A 44-digit bill built from parts, for 200.00, paid one day after the due date.
        /// </summary>
        static MV_Titulo NovoTitulo() => new MV_Titulo
        {
            CodigoBarras = ("34191" + "1153" + "0000020000" + "1090000012345678901234500").Substring(0, 44),
            FornecedorNome = "Fornecedor Ltda", FornecedorCNPJCPF = "11222333000181",
            DataVencimento = Vencimento, DataPagamento = Vencimento.AddDays(1), ValorTitulo = 200m, ValorPagamento = 200m, NumeroSequencia = "55"
        };

        /// <summary>
        /// Banco do Brasil (1) payment remittance in the FEBRABAN layout with one title and file
        /// sequence 2, in memory.
        /// </summary>
        static Entidades.MV_Arquivo RemessaPagamentoBB(MV_Titulo titulo) => new Pagamento.Remessa.Remessa().Gerar(new MV_RemessaPagamento
        {
            Titulos = { titulo }, Layout = Layout.PadraoFebraban, TipoArquivo = TipoArquivo.Sistema, SequenciaArquivo = 2,
            EmitenteBanco = new MV_EmitenteBanco
            {
                NumeroBanco = 1, Emi_CNPJ = "12345678000195", Emi_RazaoSocial = "Empresa Teste", Emi_Endereco = "Rua A", Emi_Numero = "10",
                Emi_Complemento = "", Emi_Bairro = "Centro", Emi_Cidade = "Porto Alegre", Emi_CEP = "90000-000", Emi_Estado = "RS",
                Convenio = "123456789", Agencia = "3069", DigitoAgencia = "5", Conta = "123456", DigitoConta = "7"
            }
        });

        [Fact]
        public void RemessaPagamentoPadraoFebrabanDoBancoDoBrasilEscreveSegmentosJeJ52()
        {
            var titulo = NovoTitulo();
            var arquivo = RemessaPagamentoBB(titulo);

            var l = Linhas(arquivo.Conteudo);
            // File header, batch header, J, J-52, batch trailer, file trailer.
            Assert.Equal(6, l.Length);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            Assert.Equal("00100000", l[0].Substring(0, 8));
            Assert.Equal("000002", l[0].Substring(157, 6));
            Assert.Equal("00100011C9831", l[1].Substring(0, 13));
            var j = l[2];
            Assert.Equal("0010001300001J", j.Substring(0, 14));
            // The title's 44-digit bar code is copied unchanged at columns 18 to 61.
            Assert.Equal(titulo.CodigoBarras, j.Substring(17, 44));
            Assert.Equal("FORNECEDOR LTDA", j.Substring(61, 30).TrimEnd());
            Assert.Equal("000000000020000", j.Substring(99, 15));
            // The payment date, 15/07/2025, then the paid 200.00 in cents.
            Assert.Equal("15072025", j.Substring(144, 8));
            Assert.Equal("000000000020000", j.Substring(152, 15));
            Assert.Equal("52", l[3].Substring(17, 2));
            // The supplier's inscription type 2 and its CNPJ zero-filled to 15 digits.
            Assert.Equal("2011222333000181", l[3].Substring(75, 16));
            Assert.EndsWith(".TXT", arquivo.Nome);
        }

        /// <summary>
        /// A 48-digit bill or tax code marked as such, so it goes in segment O instead of J.
        /// </summary>
        static MV_Titulo NovaConta() => new MV_Titulo
        {
            CodigoBarras = "836200000011234500481000123456789012345678901234",
            TipoCodigoBarrasPagamento = Pagamento.UtilPagamento.TipoCodigoBarrasPagamento.ConcessionariasTributos,
            FornecedorNome = "Companhia de Energia", FornecedorCNPJCPF = "11222333000181",
            DataVencimento = Vencimento, DataPagamento = Vencimento, ValorTitulo = 123.45m, ValorPagamento = 123.45m, NumeroSequencia = "56"
        };

        [Fact]
        public void RemessaPagamentoDeContaComCodigoDeBarrasVaiEmLoteDeForma11()
        {
            // Banco do Brasil's FEBRABAN layout: the batch of segment O is declared as bills and
            // taxes with barcode (positions 12-13).
            var l = Linhas(RemessaPagamentoBB(NovaConta()).Conteudo);
            Assert.Equal("11", l[1].Substring(11, 2));
            Assert.Equal("O", l[2].Substring(13, 1));

            // The older generator, for a bank its batch header names no service type for (136):
            // every record keeps its 240 columns and the bill's batch is form 11 too.
            var emitente = new MV_EmitenteBanco
            {
                NumeroBanco = 136, Emi_CNPJ = "12345678000195", Emi_RazaoSocial = "Empresa Teste", Emi_Endereco = "Rua A", Emi_Numero = "10",
                Emi_Complemento = "", Emi_Bairro = "Centro", Emi_Cidade = "Porto Alegre", Emi_CEP = "90000-000", Emi_Estado = "RS",
                Convenio = "123456", Agencia = "3069", DigitoAgencia = "5", Conta = "123456", DigitoConta = "7"
            };
            // The older generator takes the titles, the emitter and the file sequence, and returns
            // text through ToString.
            l = Linhas(new Pagamento.PagamentoRemessa().Gerar(new List<MV_Titulo> { NovaConta() }, emitente, 3).ToString());
            // Header, batch header, segment O, batch trailer and file trailer: five records.
            Assert.Equal(5, l.Length);
            Assert.All(l, x => Assert.Equal(240, x.Length));
            Assert.Equal("11", l[1].Substring(11, 2));
            Assert.Equal("O", l[2].Substring(13, 1));
        }

        [Fact]
        public void RetornoPagamentoDoItauDescreveOErroNoLote()
        {
            // Returns the descriptions keyed by code; for Itaú (341), "HA" gives a single entry.
            var descricoes = Pagamento.UtilPagamento.FuncoesHelper.DescricaoMovimentoRetorno("HA", 341);
            Assert.Equal("Erro No Lote", Assert.Single(descricoes).Value);
        }

        [Fact]
        public void RetornoPagamentoLeOsSegmentosJDoArquivoDoBanco()
        {
            // The bank answers with the file it was sent, marked as a return (143 = 2) with its
            // occurrence codes (231-240).
            var l = Linhas(RemessaPagamentoBB(NovoTitulo()).Conteudo)
                .Select((x, i) => i == 0 ? x.Substring(0, 142) + "2" + x.Substring(143) : x)
                .Select(x => x.Substring(13, 1) == "J" ? x.Substring(0, 230) + "00BD      " : x);
            string caminho = Path.GetTempFileName();
            File.WriteAllLines(caminho, l);

            // The path overload takes the file and the bank number the file must belong to.
            var lista = new Pagamento.Retorno().CarregaRetorno(caminho, 1);
            File.Delete(caminho);

            // One entry for the J segment; the J-52 beside it is skipped.
            var r = Assert.Single(lista);
            Assert.Equal(NovoTitulo().CodigoBarras, r.CodigoBarras);
            Assert.Equal("FORNECEDOR LTDA", r.Fornecedor);
            Assert.Equal("55", r.Numero);
            Assert.Equal(Vencimento, r.DataVencimento);
            Assert.Equal(Vencimento.AddDays(1), r.DataPagamento);
            Assert.Equal(200m, r.ValorPago);
            Assert.Equal("00BD      ", r.OcorrenciaCodigoMotivo);
            // The ten-column occurrence field splits into two-character codes, and the blank pairs
            // are dropped.
            Assert.Equal(new[] { "00", "BD" }, r.TiposRetornosDescricoes.Keys);
            // The occurrence date is the day the file is read, not a value in the records.
            Assert.Equal(DateTime.Today, r.DataOcorrencia);
        }

        [Fact]
        public void RetornoPagamentoRecusaUmArquivoDeRemessa()
        {
            string caminho = Path.GetTempFileName();
            // The unchanged remittance keeps its header mark, so the reader must refuse it.
            File.WriteAllText(caminho, RemessaPagamentoBB(NovoTitulo()).Conteudo);
            var erro = Assert.ThrowsAny<Exception>(() => new Pagamento.Retorno().CarregaRetorno(caminho, 1));
            File.Delete(caminho);
            // The error must say it is a remittance file.
            Assert.Contains("arquivo de remessa", erro.Message);
        }
    }
}
