/*
 * Maps a sieve entry with a description and an Ativo flag stored as a byte, not a bool.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations;
    public class TAB_ProdutosPeneiras
    {
        [Key]
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public Nullable<byte> Ativo { get; set; }
    }
}
