// Names that only Reinf.RetornaNotas (RegrasDeNegocio/Fiscal/REINF/Reinf.NotasComercializacao.cs) reads: a query over the
// notes of an older schema (service notes with the client's name, document and town on the note, the cash
// entry's payment form and value) that nothing calls. This model's tables have no such columns, so they
// are not mapped: the names let Reinf's parts compile together, and no query of this model reads them.
using System;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        [NotMapped] public string NFSE { get; set; }
        [NotMapped] public string NomeCli { get; set; }
        [NotMapped] public string CpfCnpjCliente { get; set; }
        [NotMapped] public bool? RetencaoReceita { get; set; }
        [NotMapped] public string TipoTributacaoNFSE { get; set; }
        [NotMapped] public int? CodCFOP { get; set; }
        [NotMapped] public string MunicipioCli { get; set; }
        [NotMapped] public string Uf { get; set; }
        [NotMapped] public string PaisCodigo { get; set; }
        [NotMapped] public string PaisNome { get; set; }
        [NotMapped] public decimal? Valor { get; set; }
        [NotMapped] public DateTime? DataCancelamento { get; set; }
        [NotMapped] public string Status { get; set; }
    }

    public partial class TAB_FinanceiroBancosCaixa
    {
        [NotMapped] public int? CodFormPag { get; set; }
        [NotMapped] public DateTime? DataEmissao { get; set; }
        [NotMapped] public decimal? ValorBruto { get; set; }
        [NotMapped] public int? CodPlanoCota { get; set; }
    }

    public partial class TAB_NaturezaOperacao
    {
        [NotMapped] public int? NumeroParcelas { get; set; }
    }
}
