using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    /// <summary>
    /// A client with no sale in the period, with what the report filters and prints of it.
    /// </summary>
    [Serializable]
    public class MV_ResumoClientesSemVenda
    {
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public string Telefone { get; set; }
        public int CodCidades { get; set; }
        public string Estado { get; set; }
        public int CodTipologia { get; set; }
        public int CodClientesAtividades { get; set; }
        public int CodFuncionarios { get; set; }
        public int CodFuncionariosAuxiliar { get; set; }
        public bool Associado { get; set; }
    }
}
