/*
 * Builds the transport, billing, additional-information and export sections of a layout 3.10 NF-e
 * from the `NFe` entity. Each method reads only the entity and returns a schema object for the
 * caller to attach. Optional values are set only when they are non-empty or positive. Enum members
 * are picked by parsing text, either "Item" plus a code or an upper-cased state abbreviation, so
 * unmatched text throws `ArgumentException`. Numbers become strings through
 * `ValidarCampo.ValidarCampoDecimal`, using '.' as separator and the decimal-place counts held in
 * the fields below.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using Jalritor.NF_e.Schemas.leiauteNFe_v3_10;
using Jalritor.Util;
using System.Xml.Serialization;
using System.Xml.XPath;
using TUf = Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUf;
using TUfEmi = Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUfEmi;

namespace Jalritor.NF_e
{
    /// <summary>
    /// Classe responsável por realizar o envio da NF-e
    /// </summary>
    public partial class EnvioNFe
    {
        /// <summary>
        /// Format for the duplicate due date `dVenc`, giving a year-month-day string.
        /// </summary>
        private string _dataFormat = "yyyy-MM-dd";
        /// <summary>
        /// Decimal-place counts for `ValidarCampoDecimal`. Here the 2-place count serves money
        /// values and the 3-place count serves volume weights.
        /// </summary>
        private int _decimal2casas = 2;
        private int _decimal3casas = 3;
        private int _decimal4casas = 4;
        private int _decimal8casas = 8;

        #region Private Methods

        /// <summary>
        /// Fills freight mode, carrier identity and address, vehicle and trailers, one volume block
        /// and an optional seal, in that order.
        /// </summary>
        private TNFeInfNFeTransp CriarTag_TNFeInfNFeTransp(NFe entNfe)
        {
            var nfe_InfNfeTransp = new TNFeInfNFeTransp();
            // The freight mode code maps onto an enum member by name. For example, 9 becomes
            // "Item9", and a code with no such member makes `Enum.Parse` throw.
            string modFrete = $"Item{entNfe.Trans_ModoFrete.ToString()}";
            nfe_InfNfeTransp.modFrete = (TNFeInfNFeTranspModFrete)Enum.Parse(typeof(TNFeInfNFeTranspModFrete), modFrete);

            // The numeric conversion is used only to test for a nonzero document; the original
            // string is what gets written. Empty text counts as 0, and non-digit text makes
            // `Convert.ToDecimal` throw `FormatException`.
            decimal tCpf = entNfe.Trans_CPF == "" ? 0 : Convert.ToDecimal(entNfe.Trans_CPF);
            decimal tCnpj = (entNfe.Trans_CNPJ == "") ? 0 : Convert.ToDecimal(entNfe.Trans_CNPJ);

            nfe_InfNfeTransp.transporta = new TNFeInfNFeTranspTransporta();

            var nfe_infNFeTransportaTransp = nfe_InfNfeTransp.transporta;

            // A CNPJ wins whenever it is nonzero; otherwise the CPF branch is taken. CNPJ is
            // padded to 14 digits and CPF to 11, so "123" becomes "00000000123" as a CPF.
            if (tCnpj > 0)
            {
                nfe_infNFeTransportaTransp.ItemElementName = ItemChoiceType6.CNPJ;
                nfe_infNFeTransportaTransp.Item = entNfe.Trans_CNPJ?.PadLeft(14, '0');
            }
            else
            {
                nfe_infNFeTransportaTransp.ItemElementName = ItemChoiceType6.CPF;
                nfe_infNFeTransportaTransp.Item = entNfe.Trans_CPF?.PadLeft(11, '0');
            }

            if (!string.IsNullOrEmpty(entNfe.Trans_InscricaoEstadual))
                nfe_infNFeTransportaTransp.IE = entNfe.Trans_InscricaoEstadual;

            // The state is upper-cased before parsing, so "sp" matches `SP`. `UFSpecified` tells
            // `XmlSerializer` whether to emit the value-type `UF` element at all.
            if (entNfe.Trans_SiglaUF != "")
            {
                var tUf = (TUf)Enum.Parse(typeof(TUf), entNfe.Trans_SiglaUF.ToUpper());
                nfe_infNFeTransportaTransp.UF = tUf;
                nfe_infNFeTransportaTransp.UFSpecified = true;
            }
            else
            {
                nfe_infNFeTransportaTransp.UFSpecified = false;
            }

            if (!string.IsNullOrEmpty(entNfe.Trans_EnderecoCompleto))
                nfe_infNFeTransportaTransp.xEnder = entNfe.Trans_EnderecoCompleto;

            if (!string.IsNullOrEmpty(entNfe.Trans_NomeMunicipio))
                nfe_infNFeTransportaTransp.xMun = entNfe.Trans_NomeMunicipio;

            if (!string.IsNullOrEmpty(entNfe.Trans_NomeRazaoSocial))
                nfe_infNFeTransportaTransp.xNome = entNfe.Trans_NomeRazaoSocial;

            // These two lists must stay aligned index by index, because `XmlSerializer` names each
            // `Items[i]` after `ItemsElementName[i]`. The vehicle comes first when present,
            // followed by each trailer in list order.
            IList<object> itens = new List<object>();
            IList<ItemsChoiceType5> itensNome = new List<ItemsChoiceType5>();

            if (!string.IsNullOrEmpty(entNfe.VeiTrans_Placa))
            {
                var tVeiculo = new TVeiculo();
                tVeiculo.placa = entNfe.VeiTrans_Placa.ToUpper();

                if (!string.IsNullOrEmpty(entNfe.VeiTrans_SiglaUF))
                {
                    var tUf = (TUf)Enum.Parse(typeof(TUf), entNfe.VeiTrans_SiglaUF.ToUpper());
                    tVeiculo.UF = tUf;
                }

                if (!string.IsNullOrEmpty(entNfe.VeiTrans_RNTC))
                    tVeiculo.RNTC = entNfe.VeiTrans_RNTC;

                itens.Add(tVeiculo);
                itensNome.Add(ItemsChoiceType5.veicTransp);
            }

            // Unlike the main vehicle, a trailer's UF is parsed unconditionally, so every trailer
            // needs a valid state abbreviation.
            if (entNfe.ListaReboques.Count > 0)
            {
                TVeiculo item;
                foreach (var reboque in entNfe.ListaReboques)
                {
                    item = new TVeiculo();
                    item.placa = reboque.Placa.ToUpper();
                    var tUf = (TUf)Enum.Parse(typeof(TUf), reboque.UF.ToUpper());
                    item.UF = tUf;
                    if (!string.IsNullOrEmpty(reboque.RNTC)) item.RNTC = reboque.RNTC;

                    itens.Add(item);
                    itensNome.Add(ItemsChoiceType5.reboque);
                }
            }

            // When there is neither a vehicle nor a trailer, `Items` stays null and no vehicle
            // elements are produced.
            if (itens.Count > 0)
            {
                nfe_InfNfeTransp.Items = itens.ToArray();
                nfe_InfNfeTransp.ItemsElementName = itensNome.ToArray();
            }


            // Exactly one volume block is always created, even when every volume field is empty. A
            // numbering of "0" is treated as absent, and weights are formatted with 3 decimal
            // places.
            var tNfeInfNFeEmitenfe_infNFeTranspVol = new TNFeInfNFeTranspVol();
            nfe_InfNfeTransp.vol = new TNFeInfNFeTranspVol[1];
            nfe_InfNfeTransp.vol[0] = tNfeInfNFeEmitenfe_infNFeTranspVol;
            //Espécie dos volumes (Ex: Caixa)
            if (!string.IsNullOrEmpty(entNfe.Vol_Especie))
                tNfeInfNFeEmitenfe_infNFeTranspVol.esp = entNfe.Vol_Especie;

            //Marca dos volumes (Ex: Caixa PAPELÃO XPTO)       
            if (!string.IsNullOrEmpty(entNfe.Vol_Marca))
                tNfeInfNFeEmitenfe_infNFeTranspVol.marca = entNfe.Vol_Marca;

            //Numeração dos volumes
            if (!string.IsNullOrEmpty(entNfe.Vol_Numeracao))
                if (entNfe.Vol_Numeracao != "0")
                    tNfeInfNFeEmitenfe_infNFeTranspVol.nVol = entNfe.Vol_Numeracao;

            //Peso bruto dos volumes (Kg)
            if (entNfe.Vol_PesoBruto > 0)
                tNfeInfNFeEmitenfe_infNFeTranspVol.pesoB = ValidarCampo.ValidarCampoDecimal(entNfe.Vol_PesoBruto, _decimal3casas, '.');

            //Peso liquido dos volumes (Kg)
            if (entNfe.Vol_PesoLiquido > 0)
                tNfeInfNFeEmitenfe_infNFeTranspVol.pesoL = ValidarCampo.ValidarCampoDecimal(entNfe.Vol_PesoLiquido, _decimal3casas, '.');

            //Quantidade de volumes
            if (entNfe.Vol_Quantidade > 0)
                tNfeInfNFeEmitenfe_infNFeTranspVol.qVol = entNfe.Vol_Quantidade.ToString();

            //Número do lacre
            if (!string.IsNullOrEmpty(entNfe.Vol_nLacre))
            {
                // Only a single seal is supported, taken from `Vol_nLacre`.
                var tNfeInfNFeEmiteinfNfeTransVolLacres = new TNFeInfNFeTranspVolLacres();
                tNfeInfNFeEmitenfe_infNFeTranspVol.lacres = new TNFeInfNFeTranspVolLacres[1];
                tNfeInfNFeEmitenfe_infNFeTranspVol.lacres[0] = (tNfeInfNFeEmiteinfNfeTransVolLacres);
                tNfeInfNFeEmiteinfNfeTransVolLacres.nLacre = entNfe.Vol_nLacre;
            }
            return nfe_InfNfeTransp;
        }

        /// <summary>
        /// Builds the invoice (`fat`) and installment (`dup`) parts. An empty `cobr` object is
        /// still returned when neither applies.
        /// </summary>
        private TNFeInfNFeCobr CriarTag_TNFeInfNFeCobr(NFe entNfe)
        {
            var nfe_Cobr = new TNFeInfNFeCobr();

            // Both amounts are formatted up front, but they are used only if the check below
            // passes.
            var vLiq = ValidarCampo.ValidarCampoDecimal(entNfe.Fat_ValorLiquido, _decimal2casas, '.');
            var vOrig = ValidarCampo.ValidarCampoDecimal(entNfe.Fat_ValorOriginal, _decimal2casas, '.');

            // The invoice block requires both net and original values to be positive. A zero
            // discount leaves `vDesc` null so that element is omitted.
            if (entNfe.Fat_ValorLiquido > 0 && entNfe.Fat_ValorOriginal > 0)
            {
                var nfe_Fat = new TNFeInfNFeCobrFat();
                nfe_Cobr.fat = nfe_Fat;
                nfe_Fat.nFat = entNfe.Fat_NumeroFatura;
                nfe_Fat.vDesc = (entNfe.Fat_ValorDesconto == 0) ? null : ValidarCampo.ValidarCampoDecimal(entNfe.Fat_ValorDesconto, _decimal2casas, '.');
                nfe_Fat.vLiq = vLiq;
                nfe_Fat.vOrig = vOrig;
            }

            IList<TNFeInfNFeCobrDup> itens = new List<TNFeInfNFeCobrDup>();

            if (entNfe.ListaDuplicatas.Count > 0)
            {
                foreach (var duplicata in entNfe.ListaDuplicatas)
                {
                    // Installments whose `Dup_FormaPagamento` is 1 or 3 are skipped; every other
                    // value, including 0, produces a `dup`.
                    if (duplicata.Dup_FormaPagamento != 1 && duplicata.Dup_FormaPagamento != 3)
                    {
                        var item = new TNFeInfNFeCobrDup();
                        var dataPagamento = DateTime.MinValue;
                        // The due date is parsed with the current culture. Text that cannot be
                        // parsed falls back to the current date rather than failing.
                        dataPagamento = DateTime.TryParse(duplicata.Dup_DataVencimento, out dataPagamento) ?
                            DateTime.Parse(duplicata.Dup_DataVencimento) : DateTime.Now;
                        item.dVenc = dataPagamento.ToString(_dataFormat);
                        item.nDup = duplicata.Dup_NumeroDuplicata;
                        item.vDup = ValidarCampo.ValidarCampoDecimal(duplicata.Dup_ValorDuplicata, _decimal2casas, '.');

                        itens.Add(item);
                    }
                }
            }

            // `dup` stays null when no installment qualified.
            if (itens.Count > 0)
            {
                nfe_Cobr.dup = itens.ToArray();
            }

            return nfe_Cobr;
        }

        /// <summary>
        /// `infAdFisco` has `Environment.NewLine` sequences removed, while `infCpl` keeps its text.
        /// The delivery address is prefixed with a space separator; for example, "Rua A" and "Obs"
        /// give "Rua A Obs", and with no complement the result is "Rua A ".
        /// </summary>
        private TNFeInfNFeInfAdic CriarTag_TNFeInfNFeInfAdic(NFe entNfe)
        {
            var infoAdicional = new TNFeInfNFeInfAdic();

            if (entNfe.Info_Fisco != string.Empty && entNfe.Info_Fisco != null)
                infoAdicional.infAdFisco = entNfe.Info_Fisco.Replace(Environment.NewLine, "");

            if (entNfe.Info_Complementares != string.Empty && entNfe.Info_Complementares != null)
                infoAdicional.infCpl = entNfe.Info_Complementares;

            if (entNfe.Info_EnderecoEntrega != string.Empty)
                infoAdicional.infCpl = $"{entNfe.Info_EnderecoEntrega} {infoAdicional.infCpl}";

            return infoAdicional;
        }

        /// <summary>
        /// Returns null only when both the exit state and the export location are empty. Otherwise
        /// `Exp_UFSaidaPais` must match a `TUfEmi` name exactly, since it is not upper-cased here,
        /// or `Enum.Parse` throws.
        /// </summary>
        private TNFeInfNFeExporta CriarTag_TNFeInfNFeExporta(NFe entNfe)
        {
            var tNfe_InfExporta = new TNFeInfNFeExporta();

            if (string.IsNullOrEmpty(entNfe.Exp_UFSaidaPais) && string.IsNullOrEmpty(entNfe.Exp_LocalExporta)) return null;

            tNfe_InfExporta.UFSaidaPais = (TUfEmi)Enum.Parse(typeof(TUfEmi), entNfe.Exp_UFSaidaPais);
            tNfe_InfExporta.xLocExporta = entNfe.Exp_LocalExporta;
            tNfe_InfExporta.xLocDespacho = entNfe.Exp_LocalDespacho;

            return tNfe_InfExporta;
        }

        #endregion
    }
}
