/*
 * Carries one bank file's bytes, description, import date and bank code for GravarArquivos to copy
 * into a table row.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos.Entidades
{
    public class MV_Arquivos
    {
        public int Cod { get; set; }
        public int CodBancos { get; set; }
        public byte[] Arquivo { get; set; }
        public string Descricao { get; set; }
        public DateTime DataImportacao { get; set; }
    }
}
