/*
 * Holds one NF-e record as flat, settable properties grouped by prefix: header, issuer (Emi_),
 * recipient (Des_), carrier (Transp_), totals (Tot_) and free text. It has no logic and checks
 * nothing, so every value is exactly what the caller assigned. Unset text reads as null and unset
 * numbers as zero, and dates and times arrive as preformatted strings.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_Danfe
    {
        /// <summary>
        /// The image is a string, not a byte array as in MV_DanfeNfce.LogoContribuinte, so the
        /// caller must put it in text form before assigning it.
        /// </summary>
        public string photo { get; set; }
        public string TituloCanhoto { get; set; }
        public string DestinatarioCanhoto { get; set; }

        public string CodBarra { get; set; }
        public string ID { get; set; }

        /// <summary>
        /// tpNF is the only integer in the header. Serie and nNF are strings, so any leading zeros
        /// the caller puts in them are kept.
        /// </summary>
        public int tpNF { get; set; }
        public string Serie { get; set; }
        
        public string nNF { get; set; }
        public string natOp { get; set; }
        /// <summary>
        /// dEmi, dSaiEnt and HoraSaida are separate strings, and nothing here ties them together or
        /// checks their format.
        /// </summary>
        public string dEmi { get; set; }
        public string dSaiEnt { get; set; }
        public string HoraSaida { get; set; }

        //Dados do Emitente
        public string Emi_IE { get; set; }
        public string Emi_IEST { get; set; }
        public string Emi_CPFCNPJ { get; set; }        
        public string Emi_Nome { get; set; }        
        public string Emi_Lgr { get; set; }
        public string Emi_Nro { get; set; }        
        public string Emi_Bairro { get; set; }        
        public string Emi_NomeMun { get; set; }        
        public string Emi_UF { get; set; }        
        public string Emi_CEP { get; set; }        
        public string Emi_Fone { get; set; }
        public string Emi_Site { get; set; }
        public string Emi_IM { get; set; }


        //Dados do Destinatario
        public string Des_Nome { get; set; }
        /// <summary>
        /// Des_CNPJ and Des_CPF are separate properties, so both can be set at once, and this class
        /// does not choose between them.
        /// </summary>
        public string Des_CNPJ { get; set; }
        public string Des_IE { get; set; }        
        public string Des_Lgr { get; set; }        
        public string Des_Nro { get; set; }        
        public string Des_Bairro { get; set; }        
        public string Des_NomeMun { get; set; }        
        public string Des_UF { get; set; }        
        public string Des_CEP { get; set; }
        public string Des_CPF { get; set; }
        public string Des_Fone { get; set; }
        
        /// <summary>
        /// This is a single string, so any list of entries must be joined into one text before it
        /// is assigned.
        /// </summary>
        public string Faturas_Crystal { get; set; }
        
        //Dados do Transportador        
        public string Transp_Nome { get; set; }
        public string modFrete { get; set; }
        /// <summary>
        /// As with the recipient, CNPJ and CPF are kept apart, and setting one does not clear the
        /// other.
        /// </summary>
        public string Transp_CNPJ { get; set; }
        public string Transp_CPF { get; set; }
        public string Transp_IE { get; set; }
        public string Transp_Endereco { get; set; }
        public string Transp_Cidade { get; set; }
        public string Transp_UF { get; set; }


        public string Transp_Placa { get; set; }
        public string Transp_PlacaUF { get; set; }
        public string Transp_RNTC { get; set; }


        public string Transp_Marca { get; set; }        
        public string Transp_Especie { get; set; }
        /// <summary>
        /// qVol is a whole count while both weights are decimals, so unset weights read as 0 rather
        /// than empty.
        /// </summary>
        public int qVol { get; set; }
        public decimal Transp_PesoL { get; set; }
        public decimal Transp_PesoB { get; set; }
        public string Transp_Numeracao { get; set; }


        public string Transp_CFOPRetencao { get; set; }
        public decimal Transp_ValorServicoRetencao { get; set; }
        public decimal Transp_ValorBaseCalculoRetencao { get; set; }
        public decimal Transp_AliquotaRetencao { get; set; }
        public decimal Transp_ValorICMSRetencao { get; set; }

        //Dados do Total
        public decimal Tot_BaseIcm { get; set; }
        /// <summary>
        /// Every total is a raw decimal, so rounding and currency formatting happen wherever the
        /// value is rendered.
        /// </summary>
        public decimal Tot_ValorIcm { get; set; }
        public decimal Tot_ValorProd { get; set; }
        public decimal Tot_ValorNF { get; set; }
        public decimal Tot_ValorFrete { get; set; }
        public decimal Tot_ValorDesc { get; set; }
        public decimal Tot_BaseIcmST { get; set; }
        public decimal Tot_ValorIcmST { get; set; }
        public decimal Tot_ValorDespesa { get; set; }
        public decimal Tot_vIPI { get; set; }
        public decimal Tot_vServ { get; set; }
        public decimal Tot_vServBC { get; set; }
        public decimal Tot_vServISS { get; set; }
        public decimal Tot_vBCIRRF { get; set; }
        public decimal Tot_vIRRF { get; set; }
        public decimal Tot_vSeg { get; set; }

        public string DadosNFe { get; set; }

        public string infCpl { get; set; }
        public string msgComplementar { get; set; }

        public string Info_EnderecoEntrega { get; set; }
    }
}
