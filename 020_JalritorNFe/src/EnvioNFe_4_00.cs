/*
 * Turns one NF-e item's domain data into the version 4.00 schema objects for its product
 * sub-groups: direct export, import declarations with their additions, medicines, batch
 * traceability, new vehicles and fuels. Export, import and traceability are returned as arrays,
 * with null when the source list is empty, and the caller assigns them. Medicines, vehicles and
 * fuels are appended to the shared prod.Items array, so successive calls add to it in call order
 * and keep earlier entries. Coded values become enum members by prefixing "Item" and checking
 * Enum.IsDefined before Enum.Parse; failed checks throw System.Exception with a Portuguese
 * message. Decimals go through ValidarCampo.ValidarCampoDecimal with the class's precision fields
 * and a '.' separator.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using leiauteNFe_v4_00 = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00;

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {
        #region Tag exportação - Exportação Direta

        /// <summary>
        /// Nó exportação
        /// </summary>
        /// <param name="nfeItem">Item da NF-e</param>
        /// <returns>Retorna nfdetprod/export - Detalhamento de Exportação </returns>
        private leiauteNFe_v4_00.TNFeInfNFeDetProdDetExport[] CriarTag_TNFeInfNFeDetProdDetExport_4_00(NFeItem nfeItem)
        {
            // An empty export list gives null rather than an empty array, so the caller gets no
            // export entries at all.
            if (nfeItem.ListaDadosExportacao.Count > 0)
            {
                System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdDetExport> list = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdDetExport>();

                foreach (NFeItemExportacao export in nfeItem.ListaDadosExportacao)
                {
                    leiauteNFe_v4_00.TNFeInfNFeDetProdDetExport export_4_00 = new leiauteNFe_v4_00.TNFeInfNFeDetProdDetExport();

                    // nDraw is copied as is, with no blank check, unlike the addition builder
                    // further down, which omits a blank drawback number.
                    export_4_00.nDraw = export.NumeroDrawn;


                    // The exportInd sub-object is always created, so every export entry carries
                    // chNFe, nRE and qExport, whatever their source values.
                    export_4_00.exportInd = new leiauteNFe_v4_00.TNFeInfNFeDetProdDetExportExportInd();
                    export_4_00.exportInd.chNFe = export.ChaveAcesso;
                    export_4_00.exportInd.nRE = export.NumeroRegistroExp;
                    // Quantity is passed with the four-place precision field; the other decimal
                    // fields in this file use two, three or four places.
                    export_4_00.exportInd.qExport = ValidarCampo.ValidarCampoDecimal(export.QuantidadeExp, _decimal4casas, '.');

                    list.Add(export_4_00);
                }

                return list.ToArray();
            }
            return null;
        }
        #endregion

        #region Tag Importação - Importação Direta

        /// <summary>
        /// Tag de importação
        /// </summary>
        /// <param name="nfeItem">Item da NF-e</param>
        /// <returns>Retorna nfdetprod/DI - Declaração de Importação</returns>
        private leiauteNFe_v4_00.TNFeInfNFeDetProdDI[] CriarTag_TNFeInfNFeDetProdDI_4_00(NFeItem nfeItem)
        {
            // As with export, no import declarations means null, not an empty array.
            if (nfeItem.ListaDadosImportacao.Count > 0)
            {
                System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdDI> list = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdDI>();

                foreach (NFeItemImportacao itemImp in nfeItem.ListaDadosImportacao)
                {
                    leiauteNFe_v4_00.TNFeInfNFeDetProdDI importacao_4_00 = new leiauteNFe_v4_00.TNFeInfNFeDetProdDI();

                    // All mandatory fields are checked before any of them is copied. The first
                    // missing field throws, and no array is returned for any declaration in the
                    // list.
                    if (string.IsNullOrEmpty(itemImp.CodExportador))
                        throw new System.Exception("Código do Exportador não informado");

                    System.DateTime dataConvertida;
                    // The date is turned into text and parsed back. Only a parse failure raises
                    // the error. The parsed value in dataConvertida is discarded and the variable
                    // is reused for the registration date.
                    if (!System.DateTime.TryParse(itemImp.DataDesembaraco.ToString(), out dataConvertida))
                        throw new System.Exception("Data Desambaraço não informada");

                    if (string.IsNullOrEmpty(itemImp.UfDesembaraco))
                        throw new System.Exception("UF Desembaraço não informado");

                    if (string.IsNullOrEmpty(itemImp.LocalDesembaraco))
                        throw new System.Exception("Local Desembaraço não informado");

                    if (!System.DateTime.TryParse(itemImp.DataRegistro.ToString(), out dataConvertida))
                        throw new System.Exception("Data Registro não informada");

                    if (string.IsNullOrEmpty(itemImp.NumeroDocumento))
                        throw new System.Exception("Número DI não informado");

                    importacao_4_00.cExportador = itemImp.CodExportador;

                    importacao_4_00.CNPJ = itemImp.CNPJ;
                
                    // The date is written as year-month-day with dashes, and any time-of-day part
                    // is dropped.
                    importacao_4_00.dDesemb = itemImp.DataDesembaraco.ToString("yyyy-MM-dd");

                    // Enum.IsDefined with a string is case-sensitive, so upper-casing first lets a
                    // lower-case state code match the enum member name.
                    string ufDesembaraco = itemImp.UfDesembaraco.ToUpper();
                    if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TUfEmi), ufDesembaraco))
                        throw new System.Exception("UF do Desembaraço da Importação inválido!");
                    
                    importacao_4_00.UFDesemb = (leiauteNFe_v4_00.TUfEmi)System.Enum.Parse(typeof(leiauteNFe_v4_00.TUfEmi), ufDesembaraco);
                    
                    importacao_4_00.xLocDesemb = itemImp.LocalDesembaraco;
                    importacao_4_00.dDI = itemImp.DataRegistro.ToString("yyyy-MM-dd");
                    importacao_4_00.nDI = itemImp.NumeroDocumento;

                    string tpIntermedioDesc, viaTransporteDesc;
                    
                    // The intermediation code is mapped to a member name such as "Item1" for code
                    // 1. IsDefined checks names only, so a code without a matching ItemN member is
                    // rejected before Parse.
                    tpIntermedioDesc = string.Format("Item{0}", itemImp.TipoIntermedio);
                    if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdDITpIntermedio), tpIntermedioDesc))
                        throw new System.Exception("Forma de importação inválida!");
                    importacao_4_00.tpIntermedio = (leiauteNFe_v4_00.TNFeInfNFeDetProdDITpIntermedio)System.Enum.Parse(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdDITpIntermedio), tpIntermedioDesc);

                    // The transport mode uses the same "Item" prefix mapping. Its parsed value
                    // also decides below whether vAFRMM is filled.
                    viaTransporteDesc = string.Format("Item{0}", itemImp.TipoViaTransporte);
                    if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdDITpViaTransp), viaTransporteDesc))
                        throw new System.Exception("Via de transporte da DI inválida!");
                    importacao_4_00.tpViaTransp = (leiauteNFe_v4_00.TNFeInfNFeDetProdDITpViaTransp)System.Enum.Parse(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdDITpViaTransp), viaTransporteDesc);

                    // UFTerceiroSpecified marks whether the optional third-party state is present.
                    // With no UFTerceiro it is set false and UFTerceiro is left unassigned.
                    if (!string.IsNullOrEmpty(itemImp.UFTerceiro))
                    {
                        importacao_4_00.UFTerceiroSpecified = true;
                        string ufTerceiro = itemImp.UFTerceiro.ToUpper();
                        if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TUfEmi), ufTerceiro))
                            throw new System.Exception("UF do Terceiro da Importação inválido!");
                        importacao_4_00.UFTerceiro = (leiauteNFe_v4_00.TUfEmi)System.Enum.Parse(typeof(leiauteNFe_v4_00.TUfEmi), ufTerceiro);
                    }
                    else
                        importacao_4_00.UFTerceiroSpecified = false;
                    
                    // vAFRMM is filled only when the transport mode parsed to Item1. For every
                    // other mode the field stays unassigned even if ValorAFRMM has a value.
                    if (importacao_4_00.tpViaTransp == leiauteNFe_v4_00.TNFeInfNFeDetProdDITpViaTransp.Item1)
                        importacao_4_00.vAFRMM = ValidarCampo.ValidarCampoDecimal(itemImp.ValorAFRMM, _decimal2casas, '.');
                    
                    // Each declaration builds its own additions from its own ListaAdicao, so
                    // addition numbering restarts for every declaration.
                    importacao_4_00.adi = CriarTag_TNFeInfNFeDetProdDIAdi_4_00(itemImp);

                    list.Add(importacao_4_00);
                }

                return list.ToArray();
            }
            return null;
        }

        /// <summary>
        /// Tag de Adição de importação
        /// </summary>
        /// <param name="itemImp">Item de importação</param>
        /// <returns>Retorna nfdetprod/DI/addi - Adições da Declaração de Importação</returns>
        private leiauteNFe_v4_00.TNFeInfNFeDetProdDIAdi[] CriarTag_TNFeInfNFeDetProdDIAdi_4_00(NFeItemImportacao itemImp)
        {
            // Unlike the other array builders, this one returns an empty array rather than null
            // when there are no additions.
            System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdDIAdi> list = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdDIAdi>();

            // nSeqAdic is a running position starting at 1 and set apart from NumeroAdicao. For
            // example, three additions get "1", "2" and "3" in list order, whatever their own
            // numbers are.
            int nSeqAdic = 0;
            foreach (ImportacaoAdicao adicao in itemImp.ListaAdicao)
            {
                nSeqAdic++;

                leiauteNFe_v4_00.TNFeInfNFeDetProdDIAdi importacaoAdicao_4_00 = new leiauteNFe_v4_00.TNFeInfNFeDetProdDIAdi();
                importacaoAdicao_4_00.cFabricante = adicao.CodFabricanteEstrangeiro;
                importacaoAdicao_4_00.nAdicao = adicao.NumeroAdicao.ToString();

                // A null, empty or whitespace-only drawback number leaves nDraw unset.
                if (!string.IsNullOrWhiteSpace(adicao.NumeroDrawn))
                    importacaoAdicao_4_00.nDraw = adicao.NumeroDrawn;

                importacaoAdicao_4_00.nSeqAdic = nSeqAdic.ToString();

                // Only a positive discount is written. Zero or negative values leave vDescDI
                // unset.
                if (adicao.ValorDesconto > 0)
                    importacaoAdicao_4_00.vDescDI = ValidarCampo.ValidarCampoDecimal(adicao.ValorDesconto, _decimal2casas, '.');

                list.Add(importacaoAdicao_4_00);
            }

            return list.ToArray();
        }
        #endregion

        #region Tag Medicamentos

        /// <summary>
        /// Nó de medicamentos do produto (Somente para NF-e)
        /// </summary>
        /// <param name="prod">Produto</param>
        /// <param name="nfeItem">Item da NF-e</param>
        private void CriarTag_TNFeInfNFeDetProdMed_4_00(leiauteNFe_v4_00.TNFeInfNFeDetProd prod, NFeItem nfeItem)
        {
            // With no medicines the method returns before prod.Items is touched, so a null Items
            // stays null.
            if (nfeItem.Medicamentos.Count == 0)
                return;

            System.Collections.Generic.IList<leiauteNFe_v4_00.TNFeInfNFeDetProdMed> listaMedicamentos = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdMed>();

            foreach (NFeMedicamento item in nfeItem.Medicamentos)
            {
                leiauteNFe_v4_00.TNFeInfNFeDetProdMed medicamento = new leiauteNFe_v4_00.TNFeInfNFeDetProdMed();

                // An entry with neither an Anvisa registration nor an exemption reason is skipped;
                // the other entries are still added.
                if (string.IsNullOrEmpty(item.Med_ProdutoAnvisa) && string.IsNullOrEmpty(item.Med_MotivoIsencaoAnvisa))
                {
                    continue;
                }
                // When an exemption reason is present, the registration becomes "ISENTO" even if a
                // registration number was also supplied.
                string regAnvisa = item.Med_ProdutoAnvisa;

                if (!string.IsNullOrEmpty(item.Med_MotivoIsencaoAnvisa))
                    regAnvisa = "ISENTO";

                // Only registrations shorter than 13 characters are rejected; 13 or more pass. For
                // example, a 12-character number throws and names the product code, while "ISENTO"
                // bypasses the length check.
                if (!regAnvisa.Equals("ISENTO") && regAnvisa.Length < 13)
                    throw new System.Exception(string.Format("O número de registro na Anvisa informado no produto [{0}] é inválido. Ele deve possuir 13 caracteres!", nfeItem.Prod_Codigo.ToString()));

                medicamento.cProdANVISA = regAnvisa;

                // xMotivoIsencao is filled only when a reason is given, and that is the same case
                // in which cProdANVISA became "ISENTO".
                if (!string.IsNullOrEmpty(item.Med_MotivoIsencaoAnvisa))
                    medicamento.xMotivoIsencao = item.Med_MotivoIsencaoAnvisa;

                // The maximum consumer price is always written with two places, even for exempt
                // medicines.
                medicamento.vPMC = ValidarCampo.ValidarCampoDecimal(item.Med_PrecoMaxConsumidor, _decimal2casas, '.');

                listaMedicamentos.Add(medicamento);
            }

            // A null Items is replaced by an empty array so that the length test and merge below
            // work the same way in both cases.
            if (prod.Items == null)
            {
                prod.Items = new System.Collections.Generic.List<object>().ToArray();
            }

            // If every medicine entry was skipped, listaMedicamentos is empty. Items then becomes
            // or stays an empty array.
            if (prod.Items.Length == 0)
            {
                // The typed medicine array is stored through array covariance. That works because
                // Items is only ever replaced here, never written element by element.
                prod.Items = System.Linq.Enumerable.ToArray(listaMedicamentos);
            }
            else
            {
                // Merging goes through List<object> so that the result is a true object array able
                // to hold mixed group types. Existing entries come first, so an Items holding one
                // vehicle plus two new medicines ends up with three objects, vehicle first.
                System.Collections.Generic.List<object> oldItems = new System.Collections.Generic.List<object>();
                oldItems.AddRange(prod.Items);
                oldItems.AddRange(listaMedicamentos);

                prod.Items = oldItems.ToArray();
            }
        }
        #endregion
        #region Tag Rastreabilidade

        /// <summary>
        /// Nó de Rastreabilidade
        /// </summary>
        /// <param name="nfeItem">Item da NF-e</param>
        /// <returns>Retorna nfdetprod/rastro - Opção de Rastreabilidade</returns>
        private leiauteNFe_v4_00.TNFeInfNFeDetProdRastro[] CriarTag_TNFeInfNFeDetProdRastro_4_00(NFeItem nfeItem)
        {
            // No traceability entries gives null instead of an empty array.
            if (nfeItem.Rastreabilidade.Count == 0)
                return null;

            System.Collections.Generic.IList<leiauteNFe_v4_00.TNFeInfNFeDetProdRastro> list = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdRastro>();

            foreach (NFeRastreabilidade item in nfeItem.Rastreabilidade)
            {
                leiauteNFe_v4_00.TNFeInfNFeDetProdRastro rastreio = new leiauteNFe_v4_00.TNFeInfNFeDetProdRastro();
                rastreio.nLote = item.Ras_NumLote;
                // The batch quantity uses the three-place precision field, and both dates are
                // written as year-month-day.
                rastreio.qLote = ValidarCampo.ValidarCampoDecimal(item.Ras_QtdLote, _decimal3casas, '.');
                rastreio.dFab = item.Ras_DataFabricacao.ToString("yyyy-MM-dd");
                rastreio.dVal = item.Ras_DataValidade.ToString("yyyy-MM-dd");

                // The aggregation code is written only when positive. Zero leaves cAgreg unset.
                if (item.Ras_CodigoAgregacao > 0)
                    rastreio.cAgreg = System.Convert.ToString(item.Ras_CodigoAgregacao);

                list.Add(rastreio);
            }

            return System.Linq.Enumerable.ToArray(list);
        }
        #endregion

        #region Tag Veiculos Novos

        /// <summary>
        /// Detalhamento de Veículos novos, informado somente para operações que envolve veículos novos.
        /// </summary>
        /// <param name="prod">Tag Prod</param>
        /// <param name="nfeItem">Item da NF</param>
        private void CriarTag_TNFeInfNFeDetProdVeicProd_4_00(leiauteNFe_v4_00.TNFeInfNFeDetProd prod, NFeItem nfeItem, string tipoOperacaoVeiculos)
        {
            // A null vehicle detail skips the group. Otherwise exactly one vehicle entry is built
            // for the item.
            if (nfeItem.DetalhesVeiculosNovos == null)
                return;

            // The parameter is overwritten with its "Item"-prefixed form. It and the condition and
            // restriction codes are all validated before anything is built, so a bad code throws
            // and leaves prod untouched.
            tipoOperacaoVeiculos = string.Format("Item{0}", tipoOperacaoVeiculos);
            if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdTpOp), tipoOperacaoVeiculos))
                throw new System.Exception("Tipo de Operação para Veiculos Novos inválido!");

            string condVeicDesc = string.Format("Item{0}", nfeItem.DetalhesVeiculosNovos.CondicaoVeiculo.ToString());
            if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdCondVeic), condVeicDesc))
                throw new System.Exception("Condição do Veiculo inválido!");

            string restDesc = string.Format("Item{0}", nfeItem.DetalhesVeiculosNovos.Restricao.ToString());
            if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdTpRest), restDesc))
                throw new System.Exception("Restrição do Veiculo inválido!");

            System.Collections.Generic.IList<leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProd> list = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProd>();
            // Both variables refer to the same list, and the single vehicle is added through
            // veiculosNovos.
            System.Collections.Generic.IList<leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProd> veiculosNovos = list;

            leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProd veiculoNovo = new leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProd();
            veiculoNovo.anoFab = nfeItem.DetalhesVeiculosNovos.AnoFabricacao.ToString();
            veiculoNovo.anoMod = nfeItem.DetalhesVeiculosNovos.AnoModelo.ToString();
            veiculoNovo.cCor = nfeItem.DetalhesVeiculosNovos.CodigoCor.ToString();
            veiculoNovo.cCorDENATRAN = nfeItem.DetalhesVeiculosNovos.CodigoCorDenatran.ToString();
            veiculoNovo.chassi = nfeItem.DetalhesVeiculosNovos.Chassi;
            veiculoNovo.cilin = nfeItem.DetalhesVeiculosNovos.Cilindradas.ToString();
            veiculoNovo.cMod = nfeItem.DetalhesVeiculosNovos.CodigoMarcaModelo.ToString();
            veiculoNovo.CMT = nfeItem.DetalhesVeiculosNovos.CapacidadeMaximaTracao.ToString();
            veiculoNovo.condVeic = (leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdCondVeic)System.Enum.Parse(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdCondVeic), condVeicDesc);
            veiculoNovo.dist = nfeItem.DetalhesVeiculosNovos.DistanciaEntreEixos.ToString();
            veiculoNovo.espVeic = nfeItem.DetalhesVeiculosNovos.EspecieVeiculo.ToString();
            veiculoNovo.lota = nfeItem.DetalhesVeiculosNovos.CapacidadeMaximaLotacao.ToString();
            veiculoNovo.nMotor = nfeItem.DetalhesVeiculosNovos.NumeroMotor;
            veiculoNovo.nSerie = nfeItem.DetalhesVeiculosNovos.NumeroSerie;
            veiculoNovo.pesoB = nfeItem.DetalhesVeiculosNovos.PesoBruto.ToString();
            veiculoNovo.pesoL = nfeItem.DetalhesVeiculosNovos.PesoLiquido.ToString();
            veiculoNovo.pot = nfeItem.DetalhesVeiculosNovos.Potencia.ToString();
            // Fuel type and vehicle type are zero-padded to two digits. For example, 2 becomes
            // "02", while the other numeric fields are written with plain ToString.
            veiculoNovo.tpComb = nfeItem.DetalhesVeiculosNovos.TipoCombustivel.ToString("00");
            veiculoNovo.tpOp = (leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdTpOp)System.Enum.Parse(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdTpOp), tipoOperacaoVeiculos);
            veiculoNovo.tpPint = nfeItem.DetalhesVeiculosNovos.TipoPintura.ToString();
            veiculoNovo.tpRest = (leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdTpRest)System.Enum.Parse(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdTpRest), restDesc);
            veiculoNovo.tpVeic = nfeItem.DetalhesVeiculosNovos.TipoVeiculo.ToString("00");
            // VIN is parsed from the raw CondicaoVIN text with no "Item" prefix and no IsDefined
            // check. A value that is not a member name makes Enum.Parse throw ArgumentException
            // instead of the library's own message.
            veiculoNovo.VIN = (leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdVIN)System.Enum.Parse(typeof(leiauteNFe_v4_00.TNFeInfNFeDetProdVeicProdVIN), nfeItem.DetalhesVeiculosNovos.CondicaoVIN.ToString());
            veiculoNovo.xCor = nfeItem.DetalhesVeiculosNovos.DescricaoCor;

            veiculosNovos.Add(veiculoNovo);

            // Items is merged the same way as for medicines, so the vehicle goes after any entries
            // already present.
            if (prod.Items == null)
            {
                prod.Items = new System.Collections.Generic.List<object>().ToArray();
            }

            if (prod.Items.Length == 0)
            {
                prod.Items = System.Linq.Enumerable.ToArray(veiculosNovos);
            }
            else
            {
                System.Collections.Generic.List<object> oldItems = new System.Collections.Generic.List<object>();
                oldItems.AddRange(prod.Items);
                oldItems.AddRange(veiculosNovos);

                prod.Items = oldItems.ToArray();
            }
        }
        #endregion

        #region Tag Combustivel

        /// <summary>
        /// Grupo de informações específicas para comercialização de combustíveis
        /// </summary>
        /// <param name="prod">Produto</param>
        /// <param name="nfeItem">Item da NF-e</param>
        private void CriarTag_TNFeInfNFeDetProdComb_4_00(leiauteNFe_v4_00.TNFeInfNFeDetProd prod, NFeItem nfeItem)
        {
            // With no fuels the method returns and leaves prod.Items untouched.
            if (nfeItem.Combustiveis.Count == 0)
                return;

            System.Collections.Generic.IList<leiauteNFe_v4_00.TNFeInfNFeDetProdComb> listaComb = new System.Collections.Generic.List<leiauteNFe_v4_00.TNFeInfNFeDetProdComb>();

            foreach (NFeCombustivel itemComb in nfeItem.Combustiveis)
            {
                leiauteNFe_v4_00.TNFeInfNFeDetProdComb combustivel = new leiauteNFe_v4_00.TNFeInfNFeDetProdComb();

                // An ANP code of zero counts as not informed and aborts the whole fuel list.
                if (itemComb.Comb_CodigoANP == 0)
                    throw new System.Exception("Código ANP do combustível não informado!");
                combustivel.cProdANP = itemComb.Comb_CodigoANP.ToString();

                if (string.IsNullOrEmpty(itemComb.Comb_DescricaoANP))
                    throw new System.Exception("Descrição ANP do combustível não informado!");
                combustivel.descANP = itemComb.Comb_DescricaoANP.ToString();

                // The gas percentages are each written with four places, and only when positive.
                // Zero leaves the field unset.
                if (itemComb.Comb_PercentualGasGLP > 0)
                    combustivel.pGLP = ValidarCampo.ValidarCampoDecimal(itemComb.Comb_PercentualGasGLP, _decimal4casas, '.');

                if (itemComb.Comb_PercentualGasNatNac > 0)
                    combustivel.pGNn = ValidarCampo.ValidarCampoDecimal(itemComb.Comb_PercentualGasNatNac, _decimal4casas, '.');

                if (itemComb.Comb_PercentualGasNatImp > 0)
                    combustivel.pGNi = ValidarCampo.ValidarCampoDecimal(itemComb.Comb_PercentualGasNatImp, _decimal4casas, '.');

                // vPart is written when the starting value is positive, or always for this one ANP
                // code. For that code a value of zero is still emitted.
                if (itemComb.Comb_ValorPartida > 0 || itemComb.Comb_CodigoANP.ToString().Equals("210203001"))
                    combustivel.vPart = ValidarCampo.ValidarCampoDecimal(itemComb.Comb_ValorPartida, _decimal2casas, '.');

                // CODIF is optional and set only when non-empty. The invoiced temperature quantity
                // below is also set only when positive.
                if (!string.IsNullOrEmpty(itemComb.Comb_CodigoRegistroCODIF))
                    combustivel.CODIF = itemComb.Comb_CodigoRegistroCODIF;

                if (itemComb.Comb_QuantidadeFaturada > 0)
                    combustivel.qTemp = ValidarCampo.ValidarCampoDecimal(itemComb.Comb_QuantidadeFaturada, _decimal4casas, '.');

                // The consumption state is checked against TUf, not TUfEmi, and is not
                // upper-cased, so the input case must match the member name exactly.
                string sigraUFConsumo = itemComb.Comb_SigraUFConsumo;
                if (!System.Enum.IsDefined(typeof(leiauteNFe_v4_00.TUf), sigraUFConsumo))
                    throw new System.Exception("UF do Consumidor do Combustivel inválido!");
                combustivel.UFCons = (leiauteNFe_v4_00.TUf)System.Enum.Parse(typeof(leiauteNFe_v4_00.TUf), sigraUFConsumo);

                listaComb.Add(combustivel);
            }

            // Items is merged the same way as for medicines and vehicles. Fuel entries go after
            // whatever earlier calls placed in prod.Items.
            if (prod.Items == null)
            {
                prod.Items = new System.Collections.Generic.List<object>().ToArray();
            }

            if (prod.Items.Length == 0)
            {
                prod.Items = System.Linq.Enumerable.ToArray(listaComb);
            }
            else
            {
                System.Collections.Generic.List<object> oldItems = new System.Collections.Generic.List<object>();
                oldItems.AddRange(prod.Items);
                oldItems.AddRange(listaComb);

                prod.Items = oldItems.ToArray();
            }
        }
        #endregion
    }
}
