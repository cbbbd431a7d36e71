// The part of EmailNota that loads a note for the notice mails (PopulaNota).
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota
{
    public partial class EmailNota
    {
        /// <summary>
        /// The note with its customer (and the customer's invoice e-mail), carrier, issuing company
        /// (with its NF-e environment and city) and operation nature; null for an unknown code.
        /// The fields the model holds nothing for (NFS-e number and environment, tracking message,
        /// contract model, correction letter, "always send") stay empty.
        /// </summary>
        private Nota PopulaNota(int codNota)
        {
            int tipoEmailNota = (int)TipoEmail.NotaFiscal;

            var nota = (from nt in db.TAB_Notas
                        where nt.Cod == codNota
                        select new
                        {
                            nt.DataEmissao,
                            nt.Modelo,
                            nt.NumeroNota,
                            nt.NFeID,
                            nt.Serie,
                            nt.ValorContabil,
                            nt.CodEmpresas,
                            nt.EmailEnviado,
                            Cliente = nt.TAB_Clientes.Descricao,
                            EmailCliente = db.FUN_EmailCliente(nt.CodClientes, tipoEmailNota),
                            CPFCNPJCliente = nt.CNPJCPFCliente,
                            Transportador = nt.TAB_Clientes_Transportador.Descricao,
                            EmailTransportador = nt.CodTransportadores == null ? null : db.FUN_EmailCliente(nt.CodTransportadores ?? 0, tipoEmailNota),
                            Empresa = nt.TAB_Empresas.Descricao,
                            CNPJEmpresa = nt.TAB_Empresas.CNPJ,
                            TipoAmbienteNFE = nt.TAB_Empresas.TipoAmbienteNFE,
                            CodCidadeIBGE = db.TAB_Cidades.Where(c => c.Cod == nt.TAB_Empresas.CodCidades).Select(c => c.CodCidadeIBGE).FirstOrDefault(),
                            NaturezaNaoEnviaEmail = nt.TAB_NaturezaOperacao.NaoEnviarEmail
                        }).FirstOrDefault();

            if (nota == null)
                return null;

            return new Nota
            {
                DataEmissao = nota.DataEmissao,
                Modelo = nota.Modelo ?? string.Empty,
                NumeroNota = nota.NumeroNota,
                NFeId = nota.NFeID,
                Serie = nota.Serie,
                ValorContabil = nota.ValorContabil ?? 0,
                CodEmpresas = nota.CodEmpresas,
                EmailEnviado = nota.EmailEnviado,
                Cliente = nota.Cliente,
                EmailCliente = nota.EmailCliente,
                CPFCNPJCliente = nota.CPFCNPJCliente,
                Transportador = nota.Transportador,
                EmailTransportador = nota.EmailTransportador,
                Empresa = nota.Empresa,
                CNPJEmpresa = nota.CNPJEmpresa,
                TipoAmbienteNFE = nota.TipoAmbienteNFE ?? 0,
                CodCidadeIBGE = nota.CodCidadeIBGE?.ToString(),
                NaturezaNaoEnviaEmail = nota.NaturezaNaoEnviaEmail ?? false
            };
        }
    }
}
