/*
 * Plain client row with identity and contact text, decimal Quantidade and Valor totals and a
 * TemLoteGrade flag; [Serializable] lets runtime serializers copy its fields.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_MovimentacoesClientes
    {
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public string CPFCNPJ { get; set; }
        public string Cidade { get; set; }
        public string Endereco { get; set; }
        public string Telefone { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Valor { get; set; }
        public bool TemLoteGrade { get; set; }
    }
}
