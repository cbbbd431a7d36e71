using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario.Entidades
{
    /// <summary>
    /// Screen model of a folha de salário record. The listing query fills only the identifier,
    /// company, period and value fields.
    /// </summary>
    public partial class MV_FolhaSalario
    {
        /// <summary>
        /// Not set by the listing query, so it is always false there.
        /// </summary>
        public bool Edit { get; set; }

        /// <summary>
        /// ID na tabela de folha de salário
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Matriz da empresa
        /// </summary>
        public int? CodEmpresasMatriz { get; set; }

        /// <summary>
        /// Usuario que fez o último alteração
        /// </summary>
        public int CodUsuariosAlteracao { get; set; }
     

        public decimal? ValorTotalFolhaSalario { get; set; }

        public decimal? ValorTotalBaseCalculo { get; set; }

       

        public decimal? ValorTotalExclusaoBaseCalculo { get; set; }

        public decimal? ValorTotalContribuicaoFolhaSalario { get; set; }


  
        /// <summary>
        /// Nullable like the totals above, and sorting places rows with null values according to
        /// the database's ordering of nulls.
        /// </summary>
        public decimal? AliquotaPIS { get; set; }


        /// <summary>
        /// Data a última alteração do registro
        /// </summary>
        public DateTime DataAlteracao { get; set; }

    }
}
