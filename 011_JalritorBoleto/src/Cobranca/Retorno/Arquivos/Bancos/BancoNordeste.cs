/*
 * Reads a CNAB 240 return file from FiltrosParamentros.DiretorioArquivo and turns it into
 * MV_Titulos entries. Carregar first collects one entry per segment T/U pair. Entries whose
 * movement code is a liquidation code are also marked as write-offs. It then appends separate
 * tariff-only entries. The tariff part reads the file twice: a first pass lists the title fields
 * of write-off T segments, and a second pass skips those titles while summing the T and U tariff
 * fields of the others. All passes use fixed offsets into each line, and amounts carry two implied
 * decimals.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;


namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class BancoNordeste : BancosBase
    {
        /// <summary>
        /// Title entries come first, then tariff entries. Each helper reopens the file by its path,
        /// so the file is read three times per call.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> _Retorno = new List<MV_Titulos>();
            _Retorno.AddRange(CarregarRetornoBoleto());
            _Retorno.AddRange(CarregarRetornoTarifa());
            return _Retorno;
        }

        /// <summary>
        /// The T segment creates the entry, and the following U segment completes it and adds it to
        /// the list. A U arriving without a preceding T fills whatever entry is left over, which at
        /// the start is the empty one made here. Entries already in the list are edited further
        /// through the same reference when their code is a liquidation code.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> _Retorno = new List<MV_Titulos>();
            MV_Titulos _Titulos = new MV_Titulos();

            string _linha = string.Empty;
            decimal _tarifaTitulo = 0;
            decimal _vValor = 0;
            string _dtCredito = string.Empty;
            DateTime? _dtPagamentoBoleto = null;
            // Set of movement codes treated as liquidation, built from the configured codes and a
            // list holding "06"; only U segments with one of these codes get the write-off fields
            // below.
            MV_CodigosLiquidacao _codigosLiquidacaoCarregar = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string>() { "06" }, null);

            using (StreamReader _sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (_sr.BaseStream.CanRead)
                {
                    _linha = _sr.ReadLine();

                    if (_linha == null)
                    {
                        break;
                    }

                    // Lines of any other length are skipped entirely, whatever segment they hold.
                    if (_linha.Length == 240)
                    {
                        #region layout 240
                        // The segment letter is at offset 13. Amounts have two implied decimals,
                        // so "000000000012345" becomes 12345 / 100 = 123.45. Dates are rebuilt as
                        // dd/MM/yyyy from separate day, month and year fields.
                        if (TextoHelper.Substring(_linha, 13, 1) == "T")
                        {
                            _Titulos = new MV_Titulos();
                            _Titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(_linha, 15, 2);
                            _Titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(_linha, 213, 2);
                            _Titulos.Layout = Layout.CNAB_240;
                            _Titulos.Numero = TextoHelper.Substring(_linha, 58, 15).Trim();
                            _Titulos.NossoNumero = TextoHelper.Substring(_linha, 37, 8).Trim();
                            _Titulos.Cliente = TextoHelper.Substring(_linha, 148, 40).Trim();
                            _Titulos.Valor = TextoHelper.Substring(_linha, 81, 15).Decimal() / 100;
                            _Titulos.DataVencimento = (TextoHelper.Substring(_linha, 73, 2) + "/" + TextoHelper.Substring(_linha, 75, 2) + "/" + TextoHelper.Substring(_linha, 77, 4)).Date();
                            // The T tariff is kept aside until the matching U segment copies it
                            // into ValorTarifa.
                            _tarifaTitulo = TextoHelper.Substring(_linha, 198, 15).Decimal() / 100;
                        }

                        if (TextoHelper.Substring(_linha, 13, 1) == "U")
                        {
                            _Titulos.ValorRecebido = TextoHelper.Substring(_linha, 77, 15).Decimal() / 100;
                            _Titulos.Juros = TextoHelper.Substring(_linha, 17, 15).Decimal() / 100;
                            _Titulos.Multa = 0;
                            _Titulos.Desconto = TextoHelper.Substring(_linha, 32, 15).Decimal() / 100;
                            _Titulos.DataPagamento = (TextoHelper.Substring(_linha, 145, 2) + "/" + TextoHelper.Substring(_linha, 147, 2) + "/" + TextoHelper.Substring(_linha, 149, 4)).Date();
                            _Titulos.DataOcorrencia = (TextoHelper.Substring(_linha, 137, 2) + "/" + TextoHelper.Substring(_linha, 139, 2) + "/" + TextoHelper.Substring(_linha, 141, 4)).Date();
                            _Titulos.ValorTarifa = _tarifaTitulo;

                            // The entry is added now, and the write-off block below still changes
                            // it through the same reference.
                            _Retorno.Add(_Titulos);
                        }
                        #region baixasAutomáticas
                        // From here on only liquidation U segments continue: other segments, codes
                        // outside the liquidation set and T segments all move to the next line.
                        if (TextoHelper.Substring(_linha, 13, 1) != "T" && TextoHelper.Substring(_linha, 13, 1) != "U")
                        {
                            continue;
                        }

                        if (!_codigosLiquidacaoCarregar.CodigosLiquidacao240.Contains(TextoHelper.Substring(_linha, 15, 2)))
                        {
                            continue;
                        }

                        if (TextoHelper.Substring(_linha, 13, 1) == "T")
                        {
                            continue;
                        }

                        if (TextoHelper.Substring(_linha, 13, 1) == "U")
                        {
                            // The paid amount is read raw; dividing only when positive leaves a
                            // zero amount as 0.
                            _vValor = TextoHelper.Substring(_linha, 77, 15).Decimal();


                            if (_vValor > 0)
                            {
                                _vValor = _vValor / 100;
                            }

                            _dtCredito = TextoHelper.Substring(_linha, 145, 2) + "/" + TextoHelper.Substring(_linha, 147, 2) + "/" + TextoHelper.Substring(_linha, 149, 4);
                            // A zero or blank credit date falls back to today's date in
                            // dd/MM/yyyy, so the Date() conversion below gets today instead of an
                            // empty date.
                            if (_dtCredito == "00/00/0000" || _dtCredito == "  /  /    ") _dtCredito = DateTime.Now.ToString("dd/MM/yyyy");
                            _dtPagamentoBoleto = (TextoHelper.Substring(_linha, 137, 2) + "/" + TextoHelper.Substring(_linha, 139, 2) + "/" + TextoHelper.Substring(_linha, 141, 4)).Date();
                            // When the payment date comes back as DateTime.MinValue, the credit
                            // date (possibly today's) is used instead.
                            if (_dtPagamentoBoleto == DateTime.MinValue) _dtPagamentoBoleto = _dtCredito.Date();
                        }

                        // These fields apply to the entry added by this same U segment. DataTarifa
                        // reuses the payment date, and Baixa marks the entry as a write-off.
                        _Titulos.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(_linha, 15, 2).Int());
                        _Titulos.DataCredito = _dtCredito.Date();
                        _Titulos.DataPagamentoBoleto = _dtPagamentoBoleto;
                        _Titulos.DataTarifa = _dtPagamentoBoleto;
                        _Titulos.ValorPago = _vValor;
                        _Titulos.Baixa = true;
                        #endregion
                        #endregion
                    }
                }
            }

            return _Retorno;
        }


        /// <summary>
        /// Emits one tariff-only entry per title with a nonzero tariff. Titles that also appear
        /// with a write-off movement code are excluded unless their T segment carries code 28. Line
        /// length is not checked here.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> _Retorno = new List<MV_Titulos>();
            string _linha = string.Empty;
            string _nossoNumero = string.Empty;
            string _dtArquivo = string.Empty;
            string _codTipoRetorno = string.Empty;
            string _dtVencimento = string.Empty;
            decimal _tarifaTitulo = 0;
            string _numeroNotaFiscal = string.Empty;
            List<string> _nossoNumeros = new List<string>();
            bool _liquidacaoTitulo = false;

            using (StreamReader _sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (_sr.BaseStream.CanRead)
                {
                    _linha = _sr.ReadLine();

                    if (_linha == null)
                    {
                        break;
                    }

                    // First pass: records the 20-character field at offset 37 of every T segment
                    // whose code is in Arquivos.CodigosMovimentoBaixa(). Titles listed here are
                    // excluded in the second pass.
                    if (TextoHelper.Substring(_linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(_linha, 15, 2)))
                    {
                        _numeroNotaFiscal = TextoHelper.Substring(_linha, 37, 20).Trim();
                        _nossoNumeros.Add(_numeroNotaFiscal);
                        _numeroNotaFiscal = string.Empty;
                    }
                }
            }

            using (StreamReader _sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (_sr.BaseStream.CanRead)
                {
                    _linha = _sr.ReadLine();

                    if (_linha == null)
                    {
                        break;
                    }

                    // A '0' at offset 7 marks the header line, whose date field becomes the
                    // fallback date for U segments that carry none.
                    if (TextoHelper.Substring(_linha, 7, 1) == "0")
                    {
                        string dtVencimento = TextoHelper.Substring(_linha, 143, 2) + "/" + TextoHelper.Substring(_linha, 145, 2) + "/" + TextoHelper.Substring(_linha, 147, 4);
                        if (dtVencimento != "00/00/0000" && dtVencimento != "  /  /    ")
                            _dtArquivo = dtVencimento;
                        else
                            _dtArquivo = string.Empty;
                    }

                    _codTipoRetorno = TextoHelper.Substring(_linha, 15, 2);

                    if (TextoHelper.Substring(_linha, 13, 1) == "T")
                    {
                        _numeroNotaFiscal = TextoHelper.Substring(_linha, 37, 20).Trim();

                        // Code 28 overrides the exclusion. The T tariff is kept raw here and
                        // divided by 100 only when the entry is emitted. _liquidacaoTitulo
                        // remembers the decision for the lines that follow.
                        if (!_nossoNumeros.Contains(_numeroNotaFiscal) || _codTipoRetorno == "28")
                        {
                            _nossoNumero = TextoHelper.Substring(_linha, 58, 15).Trim();
                            _tarifaTitulo = TextoHelper.Substring(_linha, 198, 15).Decimal();
                            _liquidacaoTitulo = false;
                        }
                        else
                        {
                            _liquidacaoTitulo = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(_linha, 13, 1) == "U")
                        {
                            if (!_liquidacaoTitulo)
                            {
                                string dtVencimento = TextoHelper.Substring(_linha, 137, 2) + "/" + TextoHelper.Substring(_linha, 139, 2) + "/" + TextoHelper.Substring(_linha, 141, 4);
                                if (dtVencimento != "00/00/0000" && dtVencimento != "  /  /    ")
                                    _dtVencimento = dtVencimento;
                                else
                                    _dtVencimento = string.Empty;
                                // Date fallback order: the U segment's own date, then the header
                                // date, then today.
                                if (_dtVencimento == "") _dtVencimento = _dtArquivo;
                                if (_dtVencimento == "") _dtVencimento = DateTime.Now.ToString("dd/MM/yyyy");
                                // The U tariff adds to the T tariff before scaling, e.g. raw 250 +
                                // 100 = 350, emitted as 3.50.
                                _tarifaTitulo += TextoHelper.Substring(_linha, 107, 15).Decimal();
                            }
                        }

                        // This check runs for every non-T line, not only U, so the first such line
                        // after a kept T with a nonzero sum emits the entry. Lines with a zero
                        // sum, or following an excluded title, emit nothing.
                        if (_tarifaTitulo == 0 || _liquidacaoTitulo)
                        {
                            continue;
                        }

                        _tarifaTitulo = _tarifaTitulo / 100;

                        _Retorno.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = _nossoNumero,
                            NossoNumero = _numeroNotaFiscal,
                            ValorTarifa = _tarifaTitulo,
                            DataTarifa = _dtVencimento.Date()
                        });

                        // Reset so the same tariff is not emitted again by the next non-T line.
                        _numeroNotaFiscal = string.Empty;
                        _nossoNumero = string.Empty;
                        _tarifaTitulo = 0;
                    }
                }
            }
            return _Retorno;
        }
        

        /// <summary>
        /// Receives the movement code already converted with Int(), so "06" arrives as 6. Codes
        /// other than 6 and 9 give an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 06: return "Liquidação";
                case 09: return "Baixa";
            }

            return string.Empty;
        }
    }
}
