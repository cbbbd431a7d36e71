using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Entidades
{
    /// <summary>
    /// A file of the exported version (the report layout and the like), with its content.
    /// </summary>
    public class MV_Arquivos
    {
        public Byte[] ArquivoBytes { get; set; }
        public String Descricao { get; set; }
    }
}
