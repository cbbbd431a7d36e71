/*
 * Read model for a product's emergency sheet file. Descricao is a fixed label, and Icone is
 * derived from the Arquivo value through ArquivosHelper.
 */
using Jalritor.Util.UI;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Entidades
{
    public class MV_ProdutoAgrotoxico
    {
        public int Cod { get; set; }
        public string Descricao => "Ficha de Emergência";
        public DateTime DataArquivo { get; set; }
        public string UsuarioArquivo { get; set; }
        public string Arquivo { get; set; }
        public string Icone => ArquivosHelper.RetornaIconeArquivo(Arquivo, "font-18");
    }
}
