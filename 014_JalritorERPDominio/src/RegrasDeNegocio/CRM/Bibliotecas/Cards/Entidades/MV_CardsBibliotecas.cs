/*
 * Card data for a library item: its key and linked code, a link flag, the client account, title,
 * status, text, four product levels and an information origin. The display fields have internal
 * setters, so only this assembly fills them.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Cards.Entidades
{
    public class MV_CardsBibliotecas
    {
        public MV_CardsBibliotecas()
        {

        }

        public Int32 Cod { get; set; }

        public Int32 CodVinculado { get; set; }

        public Boolean Vinculado { get; set; }

        public Int32 CodContas { get; set; }

        public String Titulo { get; internal set; }

        public Int32 CodBibliotecaConteudoStatus { get; internal set; }

        public String Texto { get; internal set; }

        public Int32 CodProdutos { get; internal set; }

        public Int32 CodProdutosItem { get; internal set; }

        public Int32 CodProdutosSubItem { get; internal set; }

        public Int32 CodProdutosItemQuartoNivel { get; internal set; }

        public Int32 OrigemInformacao { get; internal set; }

    }
}
