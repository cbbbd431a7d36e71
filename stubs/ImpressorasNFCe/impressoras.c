/*
 * Plain stand-in for the thermal printer libraries the NFC-e printing calls through P/Invoke:
 * Epson InterfaceEpsonNF32/64.dll, Bematech MP2032/MP2064.dll and DarumaFrameWork32/64.dll. One
 * source serves all of them (build.sh makes one library per DLL name). There is no device: what
 * would be printed is appended as text to a spool file, IMPRESSORA_ARQUIVO if set, else
 * "impressora_<library>.txt" in the working directory. Printer commands (ESC/POS bytes) are
 * written as "[comando N bytes]", images and QR codes as a one-line note, a cut as a dashed line.
 * Every call returns 1 (success); the status call reports a ready printer.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#ifndef BIBLIOTECA
#define BIBLIOTECA "impressora"
#endif

static FILE *spool = NULL;

static FILE *saida(void)
{
    if (!spool) {
        const char *arquivo = getenv("IMPRESSORA_ARQUIVO");
        char padrao[128];
        if (!arquivo || !*arquivo) {
            snprintf(padrao, sizeof padrao, "impressora_%s.txt", BIBLIOTECA);
            arquivo = padrao;
        }
        spool = fopen(arquivo, "a");
    }
    return spool;
}

static int escrever(const char *texto)
{
    FILE *f = saida();
    if (!f) return 0;
    fputs(texto ? texto : "", f);
    fflush(f);
    return 1;
}

/* Text without the Epson formatting tags (<n>, </n>, <c>, <ce>, ...). */
static int escrever_sem_tags(const char *texto)
{
    if (!texto) return 1;
    char *limpo = malloc(strlen(texto) + 1), *p = limpo;
    for (const char *c = texto; *c; c++) {
        if (*c == '<') {
            const char *fim = strchr(c, '>');
            if (fim && fim - c <= 12) { c = fim; continue; }
        }
        *p++ = *c;
    }
    *p = 0;
    int r = escrever(limpo);
    free(limpo);
    return r;
}

static int nota(const char *formato, const char *valor)
{
    char linha[512];
    snprintf(linha, sizeof linha, formato, valor ? valor : "");
    return escrever(linha);
}

/* Epson and Bematech */
int ConfiguraTaxaSerial(int taxa) { return 1; }
int ConfiguraModeloImpressora(int modelo) { return 1; }
int IniciaPorta(const char *porta) { return saida() ? 1 : 0; }
int FechaPorta(void) { if (spool) { fclose(spool); spool = NULL; } return 1; }
int ImprimeTexto(const char *texto) { return escrever_sem_tags(texto); }
int ImprimeTextoTag(const char *texto) { return escrever_sem_tags(texto); }
int FormataTX(const char *texto, int letra, int italico, int sublinhado, int expandido, int enfatizado) { return escrever(texto); }
int ComandoTX(const char *comando, int tamanho)
{
    char linha[64];
    snprintf(linha, sizeof linha, "[comando %d bytes]\n", tamanho);
    return escrever(linha);
}
int AcionaGuilhotina(int modo) { return escrever("\n---------------------------------------- corte\n"); }
int Le_Status(void) { return 1; }
int Le_Status_Gaveta(void) { return 0; }
int ConfiguraCodigoBarras(int altura, int largura, int hri, int fonte, int margem) { return 1; }
int ImprimeCodigoQRCODE(int a, int b, int c, int d, int e, const char *codigo) { return nota("[QR Code: %s]\n", codigo); }
int ImprimeBitmap(const char *arquivo, int modo) { return nota("[imagem %s]\n", arquivo); }
int ImprimeBmpEspecial(const char *arquivo, int x, int y, int angulo) { return nota("[imagem %s]\n", arquivo); }

/* Daruma */
int eDefinirProduto_Daruma(const char *produto) { return 1; }
int eBuscarPortaVelocidade_DUAL_DarumaFramework(void) { return saida() ? 1 : 0; }
int iImprimirTexto_DUAL_DarumaFramework(const char *texto, int tamanho) { return escrever_sem_tags(texto); }
int iEnviarBMP_DUAL_DarumaFramework(const char *arquivo) { return nota("[imagem %s]\n", arquivo); }
int iAcionarGaveta_DUAL_DarumaFramework(void) { return escrever("[gaveta aberta]\n"); }
