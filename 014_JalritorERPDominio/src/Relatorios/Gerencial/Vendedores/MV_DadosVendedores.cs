namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    /// <summary>
    /// Sales and returns of a salesperson from the invoices view, with their cost.
    /// </summary>
    public class MV_VNotas
    {
        public int CodVendedores { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoDevolucao { get; set; }
    }

    /// <summary>
    /// A salesperson's invoices' average term, weighted by their value.
    /// </summary>
    public class MV_PrazoMedio
    {
        public int CodVendedores { get; set; }
        public decimal PrazoMedio { get; set; }
    }

    /// <summary>
    /// How many sales invoices a salesperson issued and to how many clients.
    /// </summary>
    public class MV_Notas
    {
        public int CodVendedores { get; set; }
        public int QuantidadeNotas { get; set; }
        public int QuantidadeClientes { get; set; }
    }

    /// <summary>
    /// A salesperson's open receivables and, of them, the overdue ones.
    /// </summary>
    public class MV_Titulos
    {
        public int CodVendedores { get; set; }
        public decimal ValorAberto { get; set; }
        public decimal ValorVencido { get; set; }
    }

    /// <summary>
    /// Expenses of the period borne by a salesperson (employee code).
    /// </summary>
    public class MV_Despesas
    {
        public int CodFuncionarios { get; set; }
        public decimal Despesas { get; set; }
    }

    /// <summary>
    /// A client of a salesperson's portfolio; TipoPessoa true is a company.
    /// </summary>
    public class MV_Clientes
    {
        public int Cod { get; set; }
        public int? CodVendedores { get; set; }
        public bool TipoPessoa { get; set; }
    }

    /// <summary>
    /// An employee with the manager named on the record.
    /// </summary>
    public class MV_Funcionarios
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public int CodGerente { get; set; }
        public string Gerente { get; set; }
    }
}
