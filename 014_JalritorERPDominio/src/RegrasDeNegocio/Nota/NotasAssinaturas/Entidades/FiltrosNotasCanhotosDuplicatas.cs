/*
 * Carries the criteria for searching notes by canhoto, duplicata and signature situation. The
 * constructor starts every list empty rather than null, while the dates and the situation keep
 * their type defaults until set.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades
{
    public class FiltrosNotasCanhotosDuplicatas
    {
        public FiltrosNotasCanhotosDuplicatas() {

            CodEmpresas = new List<int>();
            CodFuncionarios = new List<int>();
            CodClientes = new List<int>();
            CodNaturezasOperacao = new List<int>();
            NumerosNF = new List<long>();
        }

        public List<int> CodEmpresas { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public List<int> CodFuncionarios { get; set; }
        public List<int> CodClientes { get; set; }
        public List<int> CodNaturezasOperacao { get; set; }
        public List<long> NumerosNF { get; set; }
        public SituacaoAssinatura SituacaoAssinatura { get; set; }
    }
}
