using System;
using System.Collections.Generic;
using Jalritor.Boleto.Cobranca.Entidades;

namespace Jalritor.Boleto.Entidades
{
    /// <summary>
    /// Describes one export file: where it is written, its content and layout, and the slips it
    /// covers.
    /// </summary>
    public class MV_Arquivo
    {        
        /// <summary>Nome do arquivo</summary>
        public string Nome { get; set; }
        /// <summary>Diretório de criação do arquivo</summary>
        public string Diretorio { get; set; }
        /// <summary>Conteúdo do arquivo</summary>
        public string Conteudo { get; set; }
        /// <summary>Extensão do arquivo</summary>
        public Extencion Extensao { get; set; }
        /// <summary>Campo que irá ser atualizado</summary>
        public string CampoBancoAtualizarSequencial { get; set; }
        /// <summary>Layout que será utilizado</summary>
        public String Layout { get; set; }
        /// <summary>
        /// The slips written into this file.
        /// </summary>
        public List<MV_Boleto> Boletos { get; set; }
    }
}
