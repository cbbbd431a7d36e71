/*
 * Defines two enums nested in Enumerados. TipoDocumentoIntegrar lists the document types a
 * configuration can integrate. TipoDocumentoOrigem lists the kinds of record a signature document
 * can come from. Each member carries a Description attribute, read elsewhere through
 * RetornaDescricaoDoEnumerado, and a ModulosHelper attribute tying it to the AssinaturaEletronica
 * menu module. The numbers differ between the two enums: Receituarios is 4 in one and 5 in the
 * other, so a numeric cast would pair different members.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica
{
    public class Enumerados
    {
        public Enumerados() { }

        /// <summary>
        /// These values select the folder case in ObterIdPastaOuCriar and filter the mapping rows
        /// in ConsultarDePara and ExcluirDePara.
        /// </summary>
        public enum TipoDocumentoIntegrar
        {
            [System.ComponentModel.Description("Pedidos")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            Pedidos = 1,
            [System.ComponentModel.Description("Canhotos NF")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            CanhotosNF = 2,
            [System.ComponentModel.Description("Duplicatas")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            Duplicatas = 3,
            [System.ComponentModel.Description("Receituários")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            Receituarios = 4,
            [System.ComponentModel.Description("Contratos Compra CPR")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            ContratosCompraCPR = 5,
            [System.ComponentModel.Description("Pré-Venda")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            PreVenda = 6
        }

        /// <summary>
        /// Unlike TipoDocumentoIntegrar, this enum splits Duplicatas and Receituarios into a plain
        /// kind and an NF kind.
        /// </summary>
        public enum TipoDocumentoOrigem
        {
            [System.ComponentModel.Description("Pedidos")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            Pedidos = 1,
            [System.ComponentModel.Description("Canhotos NF")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            CanhotosNF = 2,
            [System.ComponentModel.Description("Duplicatas")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            Duplicatas = 3,
            [System.ComponentModel.Description("Duplicatas NF")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            DuplicatasNF = 4,
            [System.ComponentModel.Description("Receituários")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            Receituarios = 5,
            [System.ComponentModel.Description("Receituários NF")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            ReceituariosNF = 6,
            [System.ComponentModel.Description("Contratos Compra CPR")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            ContratosCompraCPR = 7,
            [System.ComponentModel.Description("Pré-Venda")]
            [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AssinaturaEletronica)]
            PreVenda = 8,
            // Other names of the prescription documents, as the signature requests' query calls them:
            // the one of an invoice item (ReceituariosNF) and the prescription itself (Receituarios).
            [System.ComponentModel.Description("Receituários NF")]
            NotaFiscalItem = ReceituariosNF,
            /// <summary>
            /// The aliases carry no ModulosHelper attribute. Because each shares its target's
            /// number, a lookup that goes from a value to a member name may land on either member.
            /// </summary>
            [System.ComponentModel.Description("Receituários")]
            ReceitaAgronomica = Receituarios
        }
    }
}
