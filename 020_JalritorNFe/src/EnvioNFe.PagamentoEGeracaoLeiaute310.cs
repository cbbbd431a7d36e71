/*
 * Turns the entity's fiscal-note data into the objects of the schema classes, then serializes,
 * adjusts and signs them as an XML document for the sending batch. GerarNFE drives the process: it
 * draws the random numeric code, builds the access key and stores it with its check digit back on
 * the entity, then calls one CriarTag builder per block. Ide is built first because the emitter
 * and recipient builders read its tpAmb, and it in turn reads the code and digit already stored on
 * the entity. The 4.00 builders for payment, additional information, export and technical contact
 * work the same way: each reads the entity and returns one filled schema object, or null for
 * export. Two validators throw an exception with a readable message for items that break ST/CEST
 * or CSOSN rules.
 */
#region Using
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Schema;
using System.Net.Security;
using System.Reflection;
using Jalritor.NF_e.UtilNFe;
using Jalritor.NF_e.Entidade;
using System.Data.SqlClient;
using Jalritor.Util;
#endregion

namespace Jalritor.NF_e
{
    public partial class EnvioNFe
    {

        /// <summary>
        /// Builds the payment group. Entries that share the same form and card data are merged into
        /// one detPag whose vPag is their sum. Any gap between the note total and the payments is
        /// then settled, either by adding a zero-valued entry or by setting change. It may write
        /// Pag_ValorTroco back onto the entity.
        /// </summary>
        private Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePag CriarTag_TNFeInfNFePag_4_00(Entidade.NFe entNfe)
        {
            Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePag tNFeInfNFePag = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePag();
            IList<Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPag> listTNFeInfNFePagDetPag = new List<Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPag>();
            // Set when any grouped form is 90; it later stops the filler entry from being added
            // for an unpaid remainder.
            bool fpSemPagamento = false;
            // Sum of all grouped payment values; stays 0 when the list is empty, so the whole note
            // total then counts as unpaid.
            decimal pagTotalFp = 0;

            //obter valor total das formas de pagamento
            if (entNfe.ListaFormasPagamento.Count > 0)
            {
                // Groups by form plus all four card fields, so two card payments that differ only
                // in authorization number stay separate. Example: form 3 with values 50 and 30 and
                // identical card data becomes one row with Valor 80.
                var groupAux = from form in entNfe.ListaFormasPagamento
                               group form by new
                               {
                                   form.FormaPagamento,
                                   form.Card_NumAutorizacao,
                                   form.Card_TipoIntegracao,
                                   form.Card_Cnpj,
                                   form.Card_Band
                               } into g
                               select new
                               {
                                   g.Key.FormaPagamento,
                                   g.Key.Card_NumAutorizacao,
                                   g.Key.Card_TipoIntegracao,
                                   g.Key.Card_Cnpj,
                                   g.Key.Card_Band,
                                   Valor = g.Sum(x => x.Valor),
                               };

              
                // One detPag is produced per group, in the order the grouping yields them.
                foreach (var itemForm in groupAux.ToList())
                {
                    Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPag tNFeInfNFePagDetPag = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPag();
                    {
                        // Form 90 gets no indPag at all, because indPagSpecified is false, and it
                        // marks the note as having a no-payment form.
                        if (!itemForm.FormaPagamento.Equals(90))
                        {
                            // Forms 1, 2, 3, 4 and 99 map to Avista and every other code to
                            // Aprazo; the enum's integer is then turned into a schema member name.
                            string indTipoPg = string.Empty;
                            
                            // Pagto normal
                            if (itemForm.FormaPagamento == 01 || itemForm.FormaPagamento == 02 || itemForm.FormaPagamento == 03 || itemForm.FormaPagamento == 04 || itemForm.FormaPagamento == 99)
                            {
                                indTipoPg = ((int)ItemIndPagFormaPg.Avista).ToString();
                            }
                            else
                            {
                                indTipoPg = ((int)ItemIndPagFormaPg.Aprazo).ToString();
                            }

                            // Schema enum members are named "Item" plus the code, so the name is
                            // checked with IsDefined before Enum.Parse, giving a clear message
                            // instead of a parse exception.
                            string ItemIndPag = string.Format("Item{0}", indTipoPg);
                            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagIndPag), ItemIndPag).Equals(false)) throw new Exception("Indicador da Forma de Pagamento inválido!");
                            tNFeInfNFePagDetPag.indPag = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagIndPag)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagIndPag), ItemIndPag);
                            tNFeInfNFePagDetPag.indPagSpecified = true;
                        }
                        else
                        {
                            tNFeInfNFePagDetPag.indPagSpecified = false;
                            fpSemPagamento = true; //caso a forma de pagamento sem pagamento seja marcada, o valor da fatura não deve ser alterado
                        }


                        //acrecentar '0' no inicio qunado a variavel tiver um tamanho de apenas 1 caracter

                        string forma = itemForm.FormaPagamento.ToString().Length == 1 ? itemForm.FormaPagamento.ToString().PadLeft(2, '0') : itemForm.FormaPagamento.ToString();

                       
                        // tPag always has at least two characters: 3 becomes "03" and 15 stays
                        // "15". Codes of three or more digits are left as they are.
                        tNFeInfNFePagDetPag.tPag = forma;
                        //Se for outros carregar Xplicacao desse finalidade.
                        if (itemForm.FormaPagamento == 99)
                            tNFeInfNFePagDetPag.xPag = "Credito/Adiantamento";

                       
                        // The grouped sum is formatted through ValidarCampoDecimal with
                        // _decimal2casas and '.' as the separator, the same call used for every
                        // money field here.
                        tNFeInfNFePagDetPag.vPag = UtilNFe.ValidarCampo.ValidarCampoDecimal(itemForm.Valor, _decimal2casas, '.');


                        //preenche informações de cartão se necessário (só em caso de pagamentos em cartão
                        if ((itemForm.FormaPagamento == 03 || itemForm.FormaPagamento == 04) && (!string.IsNullOrEmpty(itemForm.Card_NumAutorizacao) && !string.IsNullOrEmpty(itemForm.Card_Cnpj)))
                        {
                            // The card block is added only for forms 3 and 4, and only when both
                            // the authorization number and the CNPJ are filled; otherwise the
                            // entry has no card element.
                            Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagCard card = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagCard();
                            card.CNPJ = itemForm.Card_Cnpj;
                            card.cAut = itemForm.Card_NumAutorizacao;

                            // Card_TipoIntegracao follows the same "Item" naming as indPag, and an
                            // unknown value throws before anything is assigned.
                            string tpIntegra = string.Format("Item{0}", itemForm.Card_TipoIntegracao.ToString());
                            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagCardTpIntegra), tpIntegra).Equals(false)) throw new Exception("Tipo de Integração para pgto Cartão inválido!");
                            card.tpIntegra = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagCardTpIntegra)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagCardTpIntegra), tpIntegra);

                            // The card brand is optional inside the card block and is copied as
                            // given, without checking it against a list.
                            if (!string.IsNullOrEmpty(itemForm.Card_Band))
                            {
                                string tBand = itemForm.Card_Band;
                                card.tBand = tBand;
                            }

                            tNFeInfNFePagDetPag.card = card;
                        }

                        listTNFeInfNFePagDetPag.Add(tNFeInfNFePagDetPag);
                    }
                }

                // Enumerates the grouping again to total the values; the result equals the sum of
                // every input Valor, since grouping does not drop rows.
                pagTotalFp = groupAux.ToList().Sum(x => x.Valor);
               
            }

            //lancar dif em forma inexistente (avista)
            decimal vrDif = entNfe.Icms_ValorNF - pagTotalFp;
            // Example: note total 100 and payments 80 gives vrDif 20, so a form "90" entry with
            // vPag 0 is appended. With a form 90 already present, this branch is skipped even if
            // the payments fall short.
            if (vrDif > 0 && !fpSemPagamento)
            {
                // The filler entry sets indPag to Item0 and vPag to zero; it does not carry the
                // missing 20 as a value.
                Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPag tNFeInfNFePagDetPag2 = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPag();
                tNFeInfNFePagDetPag2.indPag = Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFePagDetPagIndPag.Item0;
                string forma2 = "90";
                tNFeInfNFePagDetPag2.tPag = forma2;
                tNFeInfNFePagDetPag2.vPag = UtilNFe.ValidarCampo.ValidarCampoDecimal(0, _decimal2casas, '.');

                listTNFeInfNFePagDetPag.Add(tNFeInfNFePagDetPag2);
            } else
            {
                // Recomputed as the overpayment. Example: total 100 and payments 120 gives 20,
                // stored as Pag_ValorTroco. When payments fall short but form 90 is present, this
                // value is negative and nothing changes.
                vrDif = pagTotalFp - entNfe.Icms_ValorNF;
                if (vrDif > 0)
                {
                    entNfe.Pag_ValorTroco = vrDif;
                }
            }

            // The list becomes the detPag array, with the filler entry last if one was added.
            // vTroco is then set from Pag_ValorTroco, which may also hold a value the caller set
            // before this call.
            tNFeInfNFePag.detPag = listTNFeInfNFePagDetPag.ToArray();

            //troco
            if (entNfe.Pag_ValorTroco > 0)
                tNFeInfNFePag.vTroco = UtilNFe.ValidarCampo.ValidarCampoDecimal(entNfe.Pag_ValorTroco, _decimal2casas, '.');

            return tNFeInfNFePag;
        }
       

        /// <summary>
        /// Verifica se nos casos de contribuição pelo Regime Normal ou Simples 
        /// se um produto tributado pelo ICMS ST ou Com tributacao monofásica 
        /// ou com tributação pelo ICMS e cobrança anterior por ST está sem 
        /// a informação do CEST caso seja obrigatória
        /// </summary>
        private void ValidacoesProdutoTributadoICMSSTCEST(NFeItem nfeItem)
        { 
            //validar se o produto for tributado pelo icms st 
            //10 = tributada e com cobrança do ICMS por ST; 30 = isenta ou não tributada e com cobrança do ICMS por ST; 
            //70 = com redução de base de cálculo e cobrança do ICMS por ST; 90 = outras, operação com ICMS ST; 
            //201 - Tributada pelo Simples Nacional com permissão de crédito e com cobrança do ICMS por Substituição Tributária; 
            //202 - Tributada pelo Simples Nacional sem permissão de crédito e com cobrança do ICMS por Substituição Tributária; 
            //203 - Isenção do ICMS para faixa de receita bruta e com cobrança do ICMS por ST; 
            //500 ICMS cobrado anteriormente por substituição tributária (substituído) ou por antecipação 
            //900 - Outros recolhimentos;
            string Sprod_IcmsCst = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');
            // PadRight adds a trailing zero to a one-digit CST, for example 1 becomes "10", while
            // three-digit CSOSN values such as 201 pass through unchanged. The check applies only
            // when Prod_Codigo converts to a positive integer. CST 90 and CSOSN 900 count only
            // when the item carries an ST value above zero.
            bool produtoTributadoICMSST = (ConversorHelper.Int(nfeItem.Prod_Codigo) > 0 && (Sprod_IcmsCst.Equals("10") || Sprod_IcmsCst.Equals("30") ||
                                                                                             Sprod_IcmsCst.Equals("60") || Sprod_IcmsCst.Equals("70") ||
                                                                                             (Sprod_IcmsCst.Equals("90") && nfeItem.Prod_IcmsValorST > 0) ||
                                                                                             Sprod_IcmsCst.Equals("201") || Sprod_IcmsCst.Equals("202") || Sprod_IcmsCst.Equals("203") ||
                                                                                             Sprod_IcmsCst.Equals("500") ||
                                                                                             (Sprod_IcmsCst.Equals("900") && nfeItem.Prod_IcmsValorST > 0)));
            if (produtoTributadoICMSST)
            {
                //verificar se foi informada a informação do CEST
                if (string.IsNullOrEmpty(nfeItem.Prod_CEST))
                    throw new Exception(String.Format("Produto:{0}-{1} tributado pelo ICMS ST sem a informação do CEST.", nfeItem.Prod_Codigo, nfeItem.Prod_Descricao));
                else
                {		//validar se o código CEST tem sete digitos	
                    // Only the length is checked: any seven-character string passes, and digits
                    // are not verified.
                    if (nfeItem.Prod_CEST.Length != 7)
                        throw new Exception(String.Format("Produto:{0}-{1} tributado pelo ICMS ST com CEST inválido.", nfeItem.Prod_Codigo, nfeItem.Prod_Descricao));
                }
            }
        }

        /// <summary>
        /// Em operações que não sejam de entrada nem de remessa/retorno,
        /// quando o emitente é do Simples Nacional e o destinatário não é
        /// contribuinte de ICMS, valida se o CSOSN do produto é aceito
        /// para essa operação (102, 103, 300, 400 ou 500).
        /// </summary>
        private void ValidaCSOSNProduto(NFeItem nfeItem, Entidade.NFe nfe)
        {
            // Entry notes skip the check completely, whatever the item's CSOSN is.
            if (nfe.Ide_TipoOperacao == 0)
                return;
            
            // Items whose CFOP is one of these six listed codes are exempt from the CSOSN
            // restriction.
            if (nfeItem.Prod_CFOP == 5915 || nfeItem.Prod_CFOP == 5916 ||nfeItem.Prod_CFOP == 6915 || nfeItem.Prod_CFOP == 6916 ||nfeItem.Prod_CFOP == 5912 || nfeItem.Prod_CFOP == 5913 )
                return;

            // Padded the same way as in the ST/CEST validator, so a one-digit value can never
            // match the three-digit codes in the accepted list.
            string Sprod_IcmsCst = nfeItem.Prod_IcmsCst.ToString().PadRight(2, '0');
            int emitRegimeTributario = nfe.Emit_CodigoRegimeTributario;
            int tomadorIndicadorIE = nfe.Dest_IndicadorIE;

            // Only these five CSOSN values are accepted for the emitter and recipient combination
            // tested below.
            List<string> lstCSOSNAceitaConsumidor = new List<string> { "102", "103", "300", "400", "500" };

            // The exception is raised only when all three conditions hold; any other regime or IE
            // indicator passes without a check.
            if (emitRegimeTributario == 1 && tomadorIndicadorIE == 9 &&
                !lstCSOSNAceitaConsumidor.Contains(Sprod_IcmsCst))
            {
                throw new Exception(String.Format(
"600 - Rejeição: CSOSN incompatível na operação com Não Contribuinte. \n CSOSN utilizado no produto {0} não é compatível com cliente não contribuinte de ICMS, verifique se o CSOSN informado no produto está correto ou ajuste o cadastro do cliente caso o mesmo seja contribuinte de ICMS.", nfeItem.Prod_Codigo));
            }
        }

        /// <summary>
        /// Builds the additional-information block. infAdFisco is the fisco text followed by up to
        /// three FCP totals, each separated by " - ". infCpl holds the delivery address followed by
        /// the complementary text.
        /// </summary>
        private Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeInfAdic CriarTag_TNFeInfNFeInfAdic_4_00(Entidade.NFe entNfe)
        {
            Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeInfAdic TNFeInfNFeInfAdic = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeInfAdic();

            // Line breaks are removed from the fisco text before anything is appended to it.
            if (entNfe.Info_Fisco != string.Empty && entNfe.Info_Fisco != null)
                TNFeInfNFeInfAdic.infAdFisco = entNfe.Info_Fisco.Replace(Environment.NewLine, "");

            // Each FCP total is appended only when it is above zero, and the " - " separator is
            // added only when text already exists. Example: empty fisco text with only
            // Icms_ValorTotalFCP set gives "Valor Total do FCP:" plus the formatted value, with no
            // leading separator.
            if (entNfe.IcmsUFDestino_ValorTotalFCP > 0)
            {
                if (!string.IsNullOrEmpty(TNFeInfNFeInfAdic.infAdFisco))
                    TNFeInfNFeInfAdic.infAdFisco += " - ";

                TNFeInfNFeInfAdic.infAdFisco += string.Format("Valor ICMS do FCP para a UF de Destino:{0}",
                                  UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                  entNfe.IcmsUFDestino_ValorTotalFCP, _decimal2casas, '.'));
            }

            if (entNfe.Icms_ValorTotalFCP > 0)
            {
                if (!string.IsNullOrEmpty(TNFeInfNFeInfAdic.infAdFisco))
                    TNFeInfNFeInfAdic.infAdFisco += " - ";

                TNFeInfNFeInfAdic.infAdFisco += string.Format("Valor Total do FCP:{0}",
                                  UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                  entNfe.Icms_ValorTotalFCP, _decimal2casas, '.'));
            }

            if (entNfe.Icms_ValorTotalFCPST > 0)
            {
                if (!string.IsNullOrEmpty(TNFeInfNFeInfAdic.infAdFisco))
                    TNFeInfNFeInfAdic.infAdFisco += " - ";

                TNFeInfNFeInfAdic.infAdFisco += string.Format("Valor Total do FCP retido por ST:{0}",
                                  UtilNFe.ValidarCampo.ValidarCampoDecimal(
                                  entNfe.Icms_ValorTotalFCPST, _decimal2casas, '.'));
            }

            if (entNfe.Info_Complementares != string.Empty && entNfe.Info_Complementares != null)
                TNFeInfNFeInfAdic.infCpl = entNfe.Info_Complementares;

            //Incluir informação do endereço de entrega  no infcompl
            if (entNfe.Info_EnderecoEntrega != string.Empty)
                TNFeInfNFeInfAdic.infCpl = string.Format("{0} {1}", entNfe.Info_EnderecoEntrega, TNFeInfNFeInfAdic.infCpl);

            // Removes the en dash and em dash characters from infCpl after the address has been
            // joined in; infAdFisco is left untouched.
            if (!string.IsNullOrEmpty(TNFeInfNFeInfAdic.infCpl))
                TNFeInfNFeInfAdic.infCpl = TNFeInfNFeInfAdic.infCpl.Replace("–", "").Replace("—","");
                
            return TNFeInfNFeInfAdic;
        }      

        /// <summary>
        /// Returns the export block, or null when both the exit UF and the export location are
        /// empty.
        /// </summary>
        private Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeExporta CriarTag_TNFeInfNFeExporta_4_00(Entidade.NFe entNfe)
        {
            Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeExporta TNFeInfNFeExporta = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TNFeInfNFeExporta();

            // Null is returned only when both fields are empty; if either one is filled, the UF is
            // still required and checked.
            if (string.IsNullOrEmpty(entNfe.Exp_UFSaidaPais) && string.IsNullOrEmpty(entNfe.Exp_LocalExporta))
                return null;

            string Exp_UFSaidaPais = entNfe.Exp_UFSaidaPais;
            // The UF must match a TUfEmi member name exactly, for example "SP"; unlike the emitter
            // address, no ToUpper is applied here.
            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TUfEmi), Exp_UFSaidaPais).Equals(false))
                throw new Exception("UF da saída do país inválido!");
            TNFeInfNFeExporta.UFSaidaPais = (Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TUfEmi)Enum.Parse(typeof(Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TUfEmi), Exp_UFSaidaPais);
            
            TNFeInfNFeExporta.xLocExporta = entNfe.Exp_LocalExporta;
            TNFeInfNFeExporta.xLocDespacho = entNfe.Exp_LocalDespacho;        
            return TNFeInfNFeExporta;
        }

        /// <summary>
        /// Copies the technical-contact data that ResponsavelTecnico produces for this note into
        /// the infRespTec element.
        /// </summary>
        private Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TInfRespTec CriarTag_TinfRespTec_4_00(Entidade.NFe entNfe)
        {
            Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TInfRespTec infRespTec = new Jalritor.NF_e.Schemas._4_00.leiauteNFe_v4_00.TInfRespTec();
     
            // ResponsavelTecnico is built from the entity, so the contact data it provides can
            // vary per note.
            ResponsavelTecnico resp = new ResponsavelTecnico(entNfe);
            infRespTec.CNPJ = resp.cnpj;
            infRespTec.xContato = resp.contato;
            infRespTec.email = resp.email;
            infRespTec.fone = resp.fone;
            //se informado os dados de csrt, deve ser informado os dois campos 
            if (!string.IsNullOrEmpty(resp.csrt))
            {
                // idCSRT and hashCSRT are set together, and only when a CSRT value exists, so
                // neither appears without the other.
                infRespTec.idCSRT = resp.idCSRT;
                infRespTec.hashCSRT = resp.hashCSRT;
            }
            
            return infRespTec;
        }

        /// <summary>
        /// Builds, adjusts and signs a 3.10 sending batch that holds exactly one note, and returns
        /// the signed document.
        /// </summary>
        private System.Xml.XmlDocument GerarNFE(Entidade.NFe entNfe, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
           // idLote comes from the entity's batch number, and the batch version is fixed at "3.10"
           // to match the infNFe version.
           Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TEnviNFe TEnviNFe = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TEnviNFe();
            TEnviNFe.idLote = entNfe.nrLote;
            TEnviNFe.versao = "3.10";

            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFe TNFe = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFe();
            TEnviNFe.NFe = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFe[1];
            TEnviNFe.NFe[0] = TNFe;

            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFe TNFeInfNFe = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFe();
            TNFe.infNFe = TNFeInfNFe;

            Random gerador = new Random();
            // Random.Next excludes its upper bound, so the code falls between Ide_NumeroNF + 1 and
            // 99999998. It is written to the entity because both the key and cNF in ide read it.
            entNfe.Ide_CodNumericoChaveAcesso = gerador.Next(entNfe.Ide_NumeroNF + 1, 99999999);

            // The key body joins UF code, yyMM of the emission date, 14-digit CNPJ, 2-digit model,
            // 3-digit series, 9-digit number, emission type and the 8-digit code. For example,
            // series 1 becomes "001" and number 123 becomes "000000123".
            string stringAux = string.Format("{0}{1}{2}{3}{4}{5}{6}{7}", entNfe.Ide_CodUFEmitente,
                                            entNfe.Ide_DataHoraEmissao.ToString("yyMM"),
                                            entNfe.Emit_CNPJ.PadLeft(14, '0'),
                                            entNfe.Ide_ModeloDocumento.PadLeft(2, '0'),
                                            entNfe.Ide_Serie.ToString().PadLeft(3, '0'),
                                            entNfe.Ide_NumeroNF.ToString().PadLeft(9, '0'),
                                            entNfe.Ide_TipoEmissao.ToString(),
                                            entNfe.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0'));

            int dv;
            // GerarChaveCompleta returns the full key and passes the check digit out; the key is
            // also used in the "NFe"-prefixed Id.
            string chave = NotaFiscalHelper.GerarChaveCompleta(stringAux, out dv);
            TNFeInfNFe.Id = string.Format("NFe{0}", chave);
            TNFeInfNFe.versao = "3.10";

           
            // Stored before ide is built, because CriarTag_TNFeInfNFeIde reads
            // Ide_DigitoVerificador into cDV.
            entNfe.Ide_DigitoVerificador = dv;
            entNfe.Ide_ChaveAcessoNFe = chave;
                       

            //Identificação 
            TNFeInfNFe.ide = CriarTag_TNFeInfNFeIde(entNfe, chave);
            // Emit and dest take the environment from the already-built ide, so ide must be built
            // before them.
            TNFeInfNFe.emit = CriarTag_TNFeInfNFeEmit(entNfe, TNFeInfNFe.ide.tpAmb);
            TNFeInfNFe.dest = CriarTag_TNFeInfNFeDest(entNfe, TNFeInfNFe.ide.tpAmb); 

            TNFeInfNFe.retirada = CriarTag_TLocal_Retirada(entNfe);
            TNFeInfNFe.entrega = CriarTag_TLocal_Entrega(entNfe);
            TNFeInfNFe.autXML = CriarTag_TNFeInfNFeAutXML(entNfe);

            //Detalhes - agrupam os produtos
            TNFeInfNFe.det = CriarTag_TNFeInfNFeDet(entNfe);
            // Totals are built after the item details, in the same order the blocks are assigned.
            TNFeInfNFe.total = CriarTag_TNFeInfNFeTotal(entNfe);

            //Transportador
            TNFeInfNFe.transp = CriarTag_TNFeInfNFeTransp(entNfe);

            TNFeInfNFe.cobr = CriarTag_TNFeInfNFeCobr(entNfe);
            TNFeInfNFe.infAdic = CriarTag_TNFeInfNFeInfAdic(entNfe);
          
            //preencher informações de exportação
            TNFeInfNFe.exporta = CriarTag_TNFeInfNFeExporta(entNfe);

            // Serializes the whole batch under the fiscal portal namespace; AjustarXML then edits
            // that same document in place before signing.
            XmlDocument doc = Serializacao.Serializar<Schemas.leiauteNFe_v3_10.TEnviNFe>(TEnviNFe, "http://www.portalfiscal.inf.br/nfe");

            XmlHelper xmlHelper = new XmlHelper();
            xmlHelper.AjustarXML(entNfe, doc);            

            //Iniciando as Assinaturas
            XmlElement XmlAss = AssinarXML.AssinarXmlNfe(doc, "infNFe", certificado);

            // The signature element returned for infNFe is appended as the last child of the first
            // NFe element; if no NFe node exists, the document stays unsigned.
            XmlNode nNFe = doc.GetElementsByTagName("NFe")[0];

            if (nNFe != null)
                nNFe.AppendChild(XmlAss);


            // Checks the final InnerXml, after signing, and throws if it is empty.
            string xml = doc.InnerXml;
            //Checagem de erros no xml
            if (xml == string.Empty)
                throw new Exception("Não foi possível gerar o xml");

        
            return doc;
        }

        /// <summary>
        /// Builds the emitter block: CNPJ, names, registrations, tax regime and a Brazilian
        /// address.
        /// </summary>
        private Schemas.leiauteNFe_v3_10.TNFeInfNFeEmit CriarTag_TNFeInfNFeEmit(Entidade.NFe entNfe, Schemas.leiauteNFe_v3_10.TAmb amb)
        {
            Schemas.leiauteNFe_v3_10.TNFeInfNFeEmit TNFeInfNFeEmit = new Schemas.leiauteNFe_v3_10.TNFeInfNFeEmit();
            TNFeInfNFeEmit.ItemElementName = Schemas.leiauteNFe_v3_10.ItemChoiceType2.CNPJ;
            TNFeInfNFeEmit.Item = entNfe.Emit_CNPJ.PadLeft(14, '0');
            TNFeInfNFeEmit.xNome = entNfe.Emit_NomeRazaoSocial;

            // In environment Item2 the emitter name is replaced by the fixed homologation text,
            // whatever name the entity holds.
            if (amb == Schemas.leiauteNFe_v3_10.TAmb.Item2)
                TNFeInfNFeEmit.xNome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";

            if (!string.IsNullOrEmpty(entNfe.Emit_NomeFantasia))
                TNFeInfNFeEmit.xFant = entNfe.Emit_NomeFantasia;
            if (!string.IsNullOrEmpty(entNfe.Emit_InscricaoEstadual))
                TNFeInfNFeEmit.IE = entNfe.Emit_InscricaoEstadual;
            if (!string.IsNullOrEmpty(entNfe.Emit_InscricaoMunicipal))
                TNFeInfNFeEmit.IM = entNfe.Emit_InscricaoMunicipal;
            if (!string.IsNullOrEmpty(entNfe.Emit_CNAE))
                TNFeInfNFeEmit.CNAE = entNfe.Emit_CNAE;

            // An unknown regime code is rejected with a message before Enum.Parse runs.
            string TNFeInfNFeEmitCRT = string.Format("Item{0}", entNfe.Emit_CodigoRegimeTributario);
            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeEmitCRT), TNFeInfNFeEmitCRT).Equals(false)) throw new Exception("Regime Tributário do emitente inválido!");
            TNFeInfNFeEmit.CRT = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeEmitCRT)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeEmitCRT), TNFeInfNFeEmitCRT);

            //Endereço do Emitente
            Schemas.leiauteNFe_v3_10.TEnderEmi enderEmit = TNFeInfNFeEmit.enderEmit = new Schemas.leiauteNFe_v3_10.TEnderEmi();
            // The CEP is left-padded to 8 digits; for example, a numeric CEP of 1001000 becomes
            // "01001000".
            enderEmit.CEP = entNfe.Emit_CEP.ToString().PadLeft(8, '0');
            enderEmit.cMun = entNfe.Emit_CodMunicipio.ToString();
            enderEmit.cPais = Schemas.leiauteNFe_v3_10.TEnderEmiCPais.Item1058;
            enderEmit.cPaisSpecified = true; //fixo : brasil
            // DDD and number are joined first, then reduced to digits only by SomenteNumeros.
            enderEmit.fone = ConversorHelper.SomenteNumeros(entNfe.Emit_DDD.ToString() + entNfe.Emit_Telefone.ToString());
            // An empty street number is sent as "0".
            enderEmit.nro = string.IsNullOrEmpty(entNfe.Emit_Numero) ? "0" : entNfe.Emit_Numero;

            string Sufemit = entNfe.Emit_SiglaUF.ToUpper();
            // The UF is uppercased, then parsed without an IsDefined check, so an unknown
            // abbreviation makes Enum.Parse throw ArgumentException.
            enderEmit.UF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUfEmi)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TUfEmi), Sufemit);
            enderEmit.xBairro = entNfe.Emit_Bairro;
            if (!string.IsNullOrEmpty(entNfe.Emit_Complemento))
                enderEmit.xCpl = entNfe.Emit_Complemento;

            enderEmit.xLgr = entNfe.Emit_Logradouro;
            enderEmit.xMun = entNfe.Emit_NomeMunicipio;
            enderEmit.xPais = Schemas.leiauteNFe_v3_10.TEnderEmiXPais.BRASIL;
            enderEmit.xPaisSpecified = true;

            return TNFeInfNFeEmit;
        }

        /// <summary>
        /// Builds the identification block from the entity. The numeric code and check digit must
        /// already be stored on it, and natOp may be truncated back onto it.
        /// </summary>
        private Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIde CriarTag_TNFeInfNFeIde(Entidade.NFe entNfe, string chave)
        {
            Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIde TNFeInfNFeIde = new Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIde();
            // As elsewhere, codes become enum names such as "Item35". Fields without an IsDefined
            // guard (indPag, tpNF, indFinal, indPres, procEmi, tpAmb, tpEmis, tpImp) throw
            // ArgumentException from Enum.Parse on unknown values.
            string undUf = string.Format("Item{0}", entNfe.Ide_CodUFEmitente);

            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE), undUf).Equals(false)) throw new Exception("UF do emitente inválido!");

            TNFeInfNFeIde.cUF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TCodUfIBGE), undUf);
            TNFeInfNFeIde.cNF = entNfe.Ide_CodNumericoChaveAcesso.ToString().PadLeft(8, '0');

            // Truncation to 60 characters is written back to the entity, so the caller sees the
            // shortened text afterwards.
            if (entNfe.Ide_NaturezaOperacao.Length > 60)
                entNfe.Ide_NaturezaOperacao = entNfe.Ide_NaturezaOperacao.Substring(0, 60);

            TNFeInfNFeIde.natOp = entNfe.Ide_NaturezaOperacao;
            string tNFeInfNFeIdeIndPag = string.Format("Item{0}", entNfe.Ide_IndicadorFormaPgto);
            TNFeInfNFeIde.indPag = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPag)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPag), tNFeInfNFeIdeIndPag);

            string nModelo = string.Format("Item{0}", entNfe.Ide_ModeloDocumento);
            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TMod), nModelo).Equals(false)) throw new Exception("Modelo da NF inválido!");
            TNFeInfNFeIde.mod = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TMod)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TMod), nModelo);

            TNFeInfNFeIde.serie = entNfe.Ide_Serie.ToString();
            TNFeInfNFeIde.nNF = entNfe.Ide_NumeroNF.ToString();

            DateTime dataAux = entNfe.Ide_DataHoraEmissao;
            // The hour offset is applied before formatting; an offset of 0 leaves the stored time
            // unchanged.
            if (entNfe.FusoHorarioHorasVariacao != 0)
                dataAux = dataAux.AddHours(entNfe.FusoHorarioHorasVariacao);

	            // A literal "-" is placed before FusoHorario with its hyphens removed, so "-03:00"
	            // ends the value as "...T10:00:00-03:00". Any offset ends up written with a minus
	            // sign.
	            TNFeInfNFeIde.dhEmi = string.Format("{0}-{1}",
	                                    dataAux.ToString("yyyy-MM-ddTHH:mm:ss"),
	                                    entNfe.FusoHorario.Replace("-",string.Empty));

            string tNFeInfNFeIdeTpNF = string.Format("Item{0}", entNfe.Ide_TipoOperacao);
            TNFeInfNFeIde.tpNF = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpNF)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpNF), tNFeInfNFeIdeTpNF);
            TNFeInfNFeIde.cDV = entNfe.Ide_DigitoVerificador.ToString();
            TNFeInfNFeIde.cMunFG = entNfe.Ide_CodMunicipioGerador.ToString();

            string tNFeInfNFeIdeFinNFe = string.Format("Item{0}", entNfe.Ide_FinalidadeNFe);
            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TFinNFe), tNFeInfNFeIdeFinNFe).Equals(false)) throw new Exception("Finalidade da NF inválida!");
            TNFeInfNFeIde.finNFe = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TFinNFe)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TFinNFe), tNFeInfNFeIdeFinNFe);

            string tNFeInfNFeIdeIndFinal = string.Format("Item{0}", entNfe.Ide_Final);
            TNFeInfNFeIde.indFinal = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndFinal)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndFinal), tNFeInfNFeIdeIndFinal);

            string tNFeInfNFeIdeIndPres = string.Format("Item{0}", entNfe.Ide_Presencial.ToString());
            TNFeInfNFeIde.indPres = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPres)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIndPres), tNFeInfNFeIdeIndPres);

            // Both 01/01/1900 and DateTime.MinValue mean no exit/entry date, and dhSaiEnt is then
            // omitted. Only the date part is compared, so the time of day is ignored.
            if (entNfe.Ide_DataHoraSaidaEntrada.Date != new DateTime(1900, 1, 1) && entNfe.Ide_DataHoraSaidaEntrada != DateTime.MinValue)
            {
                // The same offset and suffix rules as dhEmi apply to the exit/entry time.
                DateTime dataAux2 = entNfe.Ide_DataHoraSaidaEntrada;
                if (entNfe.FusoHorarioHorasVariacao != 0)
                    dataAux2 = dataAux2.AddHours(entNfe.FusoHorarioHorasVariacao);

                TNFeInfNFeIde.dhSaiEnt = string.Format("{0}-{1}",
                                        dataAux2.ToString("yyyy-MM-ddTHH:mm:ss"),
                                        entNfe.FusoHorario.Replace("-", string.Empty));
            }

            string identLocalDestItem = string.Format("Item{0}", entNfe.Ide_IdentLocalDestino);
            if (Enum.IsDefined(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIdDest), identLocalDestItem).Equals(false)) throw new Exception("Identificador de local de destino inválido!");
            TNFeInfNFeIde.idDest = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIdDest)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeIdDest), identLocalDestItem);

            string identProcessoItem = string.Format("Item{0}", entNfe.Ide_ProcessoNFe);
            TNFeInfNFeIde.procEmi = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TProcEmi)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TProcEmi), identProcessoItem);

            string identAmbienteItem = string.Format("Item{0}", entNfe.Ide_Ambiente);
            TNFeInfNFeIde.tpAmb = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TAmb)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TAmb), identAmbienteItem);

            string identTipoEmissaoItem = string.Format("Item{0}", entNfe.Ide_TipoEmissao);
            TNFeInfNFeIde.tpEmis = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpEmis)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpEmis), identTipoEmissaoItem);

            string tipoImpressaoItem = string.Format("Item{0}", entNfe.Ide_TipoImpressao);
            TNFeInfNFeIde.tpImp = (Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpImp)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpImp), tipoImpressaoItem);

            TNFeInfNFeIde.verProc = entNfe.Ide_VersaoProcesso.ToString().Trim();

            // dhCont and xJust are filled for every emission type except Item1, using the entity's
            // contingency time with the same offset and suffix handling.
            if ((Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpEmis)TNFeInfNFeIde.tpEmis != Jalritor.NF_e.Schemas.leiauteNFe_v3_10.TNFeInfNFeIdeTpEmis.Item1)
            {
                DateTime dataAux3 = entNfe.Ide_DataHoraEntradaContig;
                if (entNfe.FusoHorarioHorasVariacao != 0)
                    dataAux3 = dataAux3.AddHours(entNfe.FusoHorarioHorasVariacao);

                TNFeInfNFeIde.dhCont = string.Format("{0}-{1}",
                                        dataAux3.ToString("yyyy-MM-ddTHH:mm:ss"),
                                        entNfe.FusoHorario.Replace("-", string.Empty));

                TNFeInfNFeIde.xJust = entNfe.Ide_JustificativaContig;
            }

            // Referenced notes are built last and attached to ide; the result may be empty.
            TNFeInfNFeIde.NFref = CriarTag_TNFeInfNFeRef(entNfe);
      
            return TNFeInfNFeIde;
        }


    }

}
