using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades
{
    /// <summary>
    /// A customer as GravarCliente takes it (from the screens, the APIs, the e-commerce orders and
    /// the importer). Edit updates the customer Cod; otherwise a new one is written. On an edit each
    /// field is written only while its ...Modified flag is true, which it is unless the caller
    /// clears it.
    /// </summary>
    public class MV_Clientes
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string NomeFantasia { get; set; }
        /// <summary>
        /// true: a company (CpfCnpj is stored as CNPJ); false: a person (stored as CPF).
        /// </summary>
        public bool TipoPessoa { get; set; }
        public string CpfCnpj { get; set; }
        public string RG { get; set; }
        public string InscricaoEstadual { get; set; }
        public string InscricaoMunicipal { get; set; }
        public bool Cliente { get; set; }
        public bool Fornecedor { get; set; }
        public bool Funcionario { get; set; }
        public bool Transportador { get; set; }
        public bool? Ativo { get; set; }
        /// <summary>
        /// Blocks (true) or unblocks (false) the customer; null leaves it as stored.
        /// </summary>
        public bool? Bloqueado { get; set; }

        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public int CodCidades { get; set; }
        /// <summary>
        /// The state as the order sends it (a two-letter code or the state's name).
        /// </summary>
        public string Estado { get; set; }
        public string CEP { get; set; }
        public string PontoReferencia { get; set; }

        public bool? UtilizarEnderecoPrincipalCobranca { get; set; }
        public string EnderecoPagamento { get; set; }
        public string EnderecoNumeroPagamento { get; set; }
        public string EnderecoComplementoPagamento { get; set; }
        public string BairroPagamento { get; set; }
        public string CEPPagamento { get; set; }
        public int CodCidadesPagamento { get; set; }

        /// <summary>
        /// The general e-mails in one text, separated by ';' or ','.
        /// </summary>
        public string Email { get; set; }
        public List<MV_Email> Emails { get; set; }
        public List<MV_Telefones> Telefones { get; set; }

        public int? OptantePeloSimples { get; set; }
        public bool? ContribuinteICMS { get; set; }
        public int? CodClientesAtividadeFiscal { get; set; }
        public Sexo Sexo { get; set; }
        public DateTime? DataNascimento { get; set; }
        public Jalritor.Util.EstadoCivil? EstadoCivil { get; set; }
        public int? CodVendedores { get; set; }
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        public int? CodAtividades { get; set; }
        /// <summary>
        /// The e-commerce the data came from (kept as the customer's last change by e-commerce).
        /// </summary>
        public int? CodEcommerce { get; set; }

        /// <summary>
        /// Whether an e-mail already held by another customer refuses the save.
        /// </summary>
        public bool ValidarExistenciaEmail { get; set; } = true;

        public bool NomeFantasiaModified { get; set; } = true;
        public bool ClienteModified { get; set; } = true;
        public bool FornecedorModified { get; set; } = true;
        public bool FuncionarioModified { get; set; } = true;
        public bool TransportadorModified { get; set; } = true;
        public bool InscricaoEstadualModified { get; set; } = true;
        public bool InscricaoMunicipalModified { get; set; } = true;
        public bool EnderecoComplementoModified { get; set; } = true;
        public bool PontoReferenciaModified { get; set; } = true;
        public bool OptantePeloSimplesModified { get; set; } = true;
        public bool ContribuinteICMSModified { get; set; } = true;
        public bool CodClientesAtividadeFiscalModified { get; set; } = true;
        public bool SexoModified { get; set; } = true;
        public bool AtivoModified { get; set; } = true;
        public bool BloqueadoModified { get; set; } = true;
        public bool UtilizarEnderecoPrincipalCobrancaModified { get; set; } = true;
        public bool DataNascimentoModified { get; set; } = true;
        public bool CodVendedoresModified { get; set; } = true;
        public bool EnderecoPagamentoModified { get; set; } = true;
        public bool EnderecoNumeroPagamentoModified { get; set; } = true;
        public bool EnderecoComplementoPagamentoModified { get; set; } = true;
        public bool BairroPagamentoModified { get; set; } = true;
        public bool CEPPagamentoModified { get; set; } = true;
        public bool CodCidadesPagamentoModified { get; set; } = true;
        public bool LatitudeModified { get; set; } = true;
        public bool LongitudeModified { get; set; } = true;
        public bool RGModified { get; set; } = true;
        public bool EstadoCivilModified { get; set; } = true;
        public bool CodAtividadesModified { get; set; } = true;
        public bool CodEcommerceModified { get; set; } = true;
    }
}
