using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    /// <summary>
    /// Classe de entidade Receita
    /// </summary>
    public class Receita
    {
        #region Construtor
        /// <summary>
        /// Construtor da classe Receita
        /// </summary>
        public Receita()
        {
            // Only Diagnosticos starts empty; NotasVinculadas starts as null.
            Diagnosticos = new List<ReceitaDiagnosticos>();
        }
        #endregion

        #region Propriedades
        /// <summary>
        /// Receita integrada
        /// </summary>
        public bool Integrada { get; set; }
        /// <summary>
        /// Código da Receita na aplicação RenasemOnline Agrotoxicos
        /// </summary>
        public int CodReceitaAgronomica { get; set; }
        /// <summary>
        /// Número do receituário do fornecedor. Se for vazio, o número do receiturário é o CodReceitaAgronomica
        /// </summary>
        public string NumeroReceita { get; set; }
        /// <summary>
        /// Número do receituário a ser utilizado na Integração
        /// </summary>
        public string NumeroReceitaIntegracao { get; set; }
        /// <summary>
        /// Número da ART/TRT do responsável técnico da emissão da receita
        /// </summary>
        public string NumeroARTTRT { get; set; }
        /// <summary>
        /// Código do IBGE do Município do Responsável Técnico
        /// </summary>
        public int CodigoIBGEMunicipioTecnico { get; set; }
        /// <summary>
        /// CPF do responsável técnico da emissão da receita
        /// </summary>
        public string CPFTecnico { get; set; }
        /// <summary>
        /// Nome do responsável técnico da emissão da receita
        /// </summary>
        public string NomeTecnico { get; set; }
        /// <summary>
        /// Data da emissão da receita
        /// </summary>
        public DateTime DataEmissao { get; set; }
        /// <summary>
        /// CPF ou CNPJ do cliente (sem máscara)
        /// </summary>
        public string CPFCNPJCliente { get; set; }
        /// <summary>
        /// Nome do cliente
        /// </summary>
        public string NomeCliente { get; set; }
        /// <summary>
        /// Localidade da aplicação dos diagnósticos
        /// </summary>
        public string LocalAplicacao { get; set; }
        /// <summary>
        /// Código de Integração da Localidade da Aplicação
        /// </summary>
        public int CodigoIntegracaoLocalAplicacao { get; set; }
        /// <summary>
        /// CEP da localidade que será recebida na aplicação (opcional)
        /// </summary>
        public string CepLocalAplicacao { get; set; }
        /// <summary>
        /// Número do Inscrição Estadual (opcional)
        /// </summary>
        public string IELocalAplicacao { get; set; }
        /// <summary>
        /// Nome da Propriedade onde será aplicado os diagnósticos (opcional)
        /// </summary>
        public string NomePropriedadeLocalAplicacao { get; set; }
        /// <summary>
        /// Código do IBGE do Município da Propriedade (opcional)
        /// </summary>
        public string IBGELocalAplicacao { get; set; }
        /// <summary>
        /// CNPJ da empresa que emitiu a receita
        /// </summary>
        public string CNPJEmpresa { get; set; }
        /// <summary>
        /// Razão Social da empresa que emitiu a receita
        /// </summary>
        public string RazaoSocialEmpresa { get; set; }
        /// <summary>
        /// Lista de diagnósticos a serem enviados para a aplicação
        /// </summary>
        public List<ReceitaDiagnosticos> Diagnosticos { get; set; }
        /// <summary>
        /// Lista das notas que serão vinculadas à receita
        /// </summary>
        public List<Nota> NotasVinculadas { get; set; }
        /// <summary>
        /// Se for true, exclui as informações enviadas por aquela receita
        /// </summary>
        public bool Cancelada { get; set; }
        /// <summary>
        /// Motivo de cancelamento da Receita (SIGA)
        /// </summary>
        public string MotivoCancelamento { get; set; }
        #endregion
    }
}
