/*
 * Maps a free-text card brand description to an application-relative path of a 32-pixel brand
 * icon. The description is normalized once and then tested against brand tokens by substring in a
 * fixed order, and the first match wins. A generic card icon is returned when nothing matches.
 */
using Telerik.Web.UI;
using System;
using System.Linq;
using System.Web;
using System.Net.Mail;

namespace Jalritor.Util.UI
{
    /// <summary>
    /// Stateless helper whose only member is the brand-to-icon lookup below.
    /// </summary>
    public static class CartaoCreditoHelper
    {
        /// <summary>
        /// Returns a "~/"-prefixed virtual path that is never null or empty. A null description
        /// throws NullReferenceException at the normalization step.
        /// </summary>
        public static string RetornaURLImagemBandeiraCartao(string Descricao)
        {
            // Stays empty until a branch assigns it, which is what the final fallback tests.
            string Url = string.Empty;
            //verifica pela descrição padronizada pois ao chamar o Policard a partir da consulta de bin do Bin.Rog a descrição volta como POLI CARD
            Descricao = Descricao.Replace(" ", "").ToUpper();
            // Tokens are matched with Contains on the space-free uppercase text, so "Master Card"
            // becomes "MASTERCARD" and matches here. A later token is only tested if every earlier
            // one failed, so a new brand whose normalized name contains an existing token must be
            // placed above that token.
            if (Descricao.Contains("MASTERCARD"))
            {
                Url = "~/IMG/Cartoes/cardMaster_32.PNG";
            }
            else if (Descricao.Contains("VISA"))
            {
                Url = "~/IMG/Cartoes/cardVisa_32.PNG";
            }
            else if (Descricao.Contains("BANRICARD"))
            {
                Url = "~/IMG/Cartoes/cardBanricard_32.PNG";
            }
            else if (Descricao.Contains("BANRICOMPRAS"))
            {
                Url = "~/IMG/Cartoes/cardBanri_32.PNG";
            }
            else if (Descricao.Contains("AMERICANEXPRESS"))
            {
                Url = "~/IMG/Cartoes/cardAmex_32.PNG";
            }
            else if (Descricao.Contains("AURA"))
            {
                Url = "~/IMG/Cartoes/cardAura_32.PNG";
            }
            else if (Descricao.Contains("DINER"))
            {
                // Because the match is by substring, this branch also covers forms such as
                // "DINERS" and "DINERS CLUB".
                Url = "~/IMG/Cartoes/cardDiners_32.PNG";
            }
            else if (Descricao.Contains("DISCOVERNETWORK"))
            {
                Url = "~/IMG/Cartoes/cardDiscover_32.PNG";
            }
            else if (Descricao.Contains("ALELO"))
            {
                Url = "~/IMG/Cartoes/cardAlelo_32.PNG";
            }
            else if (Descricao.Contains("ELO"))
            {
                // Only reached when ALELO did not match. "ALELO" contains "ELO", so if the order
                // were reversed an Alelo description would get the Elo icon.
                Url = "~/IMG/Cartoes/cardElo_32.PNG";
            }
            else if (Descricao.Contains("HIPERCARD"))
            {
                Url = "~/IMG/Cartoes/cardHipercard_32.PNG";
            }
            else if (Descricao.Contains("HIPER"))
            {
                // Same ordering rule: "HIPER CARD" normalizes to "HIPERCARD" and takes the branch
                // above, so only other descriptions containing "HIPER" land here.
                Url = "~/IMG/Cartoes/cardHiper_32.PNG";
            }
            else if (Descricao.Contains("JCB"))
            {
                Url = "~/IMG/Cartoes/cardJcb_32.PNG";
            }
            else if (Descricao.Contains("SOROCRED"))
            {
                Url = "~/IMG/Cartoes/cardSorocred_32.PNG";
            }
            else if (Descricao.Contains("GOODCARD"))
            {
                Url = "~/IMG/Cartoes/cardGoodCard_32.PNG";
            }
            else if (Descricao.Contains("CREDZ"))
            {
                Url = "~/IMG/Cartoes/cardCredz_32.PNG";
            }
            else if (Descricao.Contains("BANESCARD"))
            {
                Url = "~/IMG/Cartoes/cardBanesCard_32.PNG";
            }
            else if (Descricao.Contains("GREENCARD"))
            {
                Url = "~/IMG/Cartoes/cardGreenCard_32.PNG";
            }
            else if (Descricao.Contains("MAIS"))
            {
                // Any description containing "MAIS" lands here, ahead of every token tested below
                // it.
                Url = "~/IMG/Cartoes/cardMais_32.PNG";
            }
            else if (Descricao.Contains("POLICARD"))
            {
                Url = "~/IMG/Cartoes/cardPoliCard_32.PNG";
            }
            else if (Descricao.Contains("CABAL"))
            {
                Url = "~/IMG/Cartoes/cardCabal_32.PNG";
            }
            else if (Descricao.Contains("CALCARD"))
            {
                Url = "~/IMG/Cartoes/cardCalCard_32.PNG";
            }
            else if (Descricao.Contains("SODEXO"))
            {
                Url = "~/IMG/Cartoes/cardSodexo_32.PNG";
            }
            else if (Descricao.Contains("TICKET"))
            {
                Url = "~/IMG/Cartoes/cardTicket_32.PNG";
            }
            else if (Descricao.Contains("REDECOMPRAS"))
            {
                Url = "~/IMG/Cartoes/cardRedeCompras_32.PNG";
            }
            else if (Descricao.Contains("VEROCHEQUE"))
            {
                Url = "~/IMG/Cartoes/cardVeroCheque_32.PNG";
            }
            else if (Descricao.Contains("VRBENEFICIOS"))
            {
                Url = "~/IMG/Cartoes/cardVR_32.PNG";
            }
            else if (Descricao.Contains("VERDECARD"))
            {
                Url = "~/IMG/Cartoes/cardVerdeCard_32.PNG";
            }
            else if (Descricao.Contains("VALECARD"))
            {
                Url = "~/IMG/Cartoes/cardValeCard_32.PNG";
            }
            else if (Descricao.Contains("COOPERCRED"))
            {
                Url = "~/IMG/Cartoes/cardCooperCard_32.PNG";
            }
            else if (Descricao.Contains("AGIPLAN"))
            {
                Url = "~/IMG/Cartoes/cardAgiplan_32.PNG";
            }
            else if (Descricao.Contains("CREDPAR"))
            {
                Url = "~/IMG/Cartoes/cardCredpar_32.PNG";
            }
            else if (Descricao.Contains("CREDSYSTEM"))
            {
                Url = "~/IMG/Cartoes/cardCredSystem_32.PNG";
            }
            else if (Descricao.Contains("CREDISIS"))
            {
                Url = "~/IMG/Cartoes/cardCrediSis_32.PNG";
            }
            else if (Descricao.Contains("AVANCARD"))
            {
                Url = "~/IMG/Cartoes/cardAvanCard_32.PNG";
            }
            else if (Descricao.Contains("BANPARA"))
            {
                Url = "~/IMG/Cartoes/cardBanpara_32.PNG";
            }
            else if (Descricao.Contains("BIGCARD"))
            {
                Url = "~/IMG/Cartoes/cardBigCard_32.PNG";
            }
            else if (Descricao.Contains("ROMCARD"))
            {
                Url = "~/IMG/Cartoes/cardRomcard_32.PNG";
            }
            else if( Descricao.Contains("PIX")) {
                // PIX is tested last, so a description that also contains any earlier token gets
                // that token's icon instead.
                Url = "~/IMG/Cartoes/cardPix_32.PNG";
            }

            // Fallback for empty descriptions and for any text that contains none of the tokens
            // above.
            if (Url == string.Empty) Url = "~/IMG/Cartoes/card_32.png";
            return Url;
        }
    }
}
