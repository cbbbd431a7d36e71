namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes.ModelView
{
    /// <summary>
    /// One row of the cheque summary subreport: the received cheques not yet settled of one
    /// customer in one company, split into overdue and not yet due. The subreport's data source
    /// name "MV_ResumoCheques" must match this type name.
    /// </summary>
    public class MV_ResumoCheques
    {
        public int CodClientes { get; set; }
        public int CodEmpresas { get; set; }
        public string DescricaoClientes { get; set; }
        public int Quantidade { get; set; }
        public decimal ValorVencido { get; set; }
        public decimal ValorAVencer { get; set; }
        public decimal ValorTotal { get; set; }
    }
}
