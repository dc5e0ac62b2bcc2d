''' <summary>
''' Printing: Imprimir and the "Registros Pendentes" label register, in the report window, the firm,
''' the title of the last read and its records (all, or the pending ones), with the errors found;
''' in mode 5, history tab, the functions without lotação come in their own report. Firms of their
''' own (170s).
''' </summary>
Public Class ImpressaoTests

    ''' <summary>
    ''' The date of the seeded acts, in the machine's short date format, as the CSV rows write it.
    ''' </summary>
    Private ReadOnly d1 As String = New Date(2020, 1, 10).ToShortDateString

    ''' <summary>Reads mode 1 (Ato Normativo) of the firm as the read button does, from a CSV with these rows.</summary>
    Private Shared Sub LeAtos(firma As Integer, ParamArray linhas() As String)
        ' Prepara runs before the firm is switched, so its AFPAI02 check and entity load use firm
        ' 1; it also clears Mensagens.
        Ambiente.Prepara()
        CadSis.CodFirma = firma
        CadSis.Modo = 1
        CadSis.SubModo = 1
        CadSis.SemCSV = False
        ' The firm's acts in the database: 10/2020 and 11/2021, both dated 10/01/2020; the CSV
        ' rows are compared against these.
        Executa("INSERT INTO AtosNormativo (CODEMP,CODFIRMA,Numero,Ano,Tipo,DataPublicacao,DataVigencia) VALUES (1,@firma,10,2020,6,@d,@d), (1,@firma,11,2021,3,@d,@d)", New With {firma, .d = New Date(2020, 1, 10)})
        EscolheCSV({"Município;Entidade;Número;Ano;Tipo de Norma;Data de Publicação;Data de Vigência"}.Concat(linhas).ToArray)
        Call New dbPrincipal().AtoNormativo()
    End Sub

    ''' <summary>The rows of each source of the report window now open with that layout, which is then closed.</summary>
    Private Shared Function Relatorio(layout As String) As Dictionary(Of String, DataTable)
        ' Single throws when no window, or more than one, has that title, which is why each report
        ' read here is closed before the next print.
        Dim janela = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = layout)
        ' One tab per registered source, named by its RegData key and kept in registration order,
        ' so Keys keeps the order the program registered the sources.
        Dim fontes = janela.Controls.OfType(Of TabControl).Single.TabPages.Cast(Of TabPage).
            ToDictionary(Function(aba) aba.Text, Function(aba) CType(CType(aba.Controls(0), DataGridView).DataSource, DataTable))
        janela.Close()
        Return fontes
    End Function

    <Fact>
    Public Sub ImprimeODocumentoDaLeituraEOsPendentes()
        ' Three CSV rows: 10/2020, which is also in the database; 12/2022, which is not; and
        ' 13/2022 with an empty vigência date. Act 11/2021 is only in the database.
        LeAtos(171, "Vila Nova;" & Entidade & ";10;2020;Lei;" & d1 & ";" & d1,
                    "Vila Nova;" & Entidade & ";12;2022;Decreto;" & d1 & ";" & d1,
                    "Vila Nova;" & Entidade & ";13;2022;Portaria;" & d1 & ";")
        ' Firm 171's month row is added only after the read, yet its name reaches the Firma
        ' source, which is therefore filled at print time.
        Executa("INSERT INTO AFPAI02 (CODEMP,CODFIRMA,ANO,MES,NOMFIRMA) VALUES (1,171,@ano,@mes,'CAMARA DE VILA NOVA')", New With {.ano = AnoTeste, .mes = MesTeste})

        Clica(Tela.ImprimirButton)
        Dim fontes = Relatorio("Documento de Atos Normativos.mrt")
        Assert.Equal({"Firma", "Documento", "Registros", "erros", "inconsistentes"}, fontes.Keys)
        Assert.Equal("CAMARA DE VILA NOVA", fontes("Firma").Rows(0)("Nome"))
        Assert.Equal({"Documento de Atos Normativos", "Número / Ano", "Descrição"}, fontes("Documento").Rows(0).ItemArray)
        ' The four records, three from the CSV and 11/2021 from the database, end up with one each
        ' of statuses 0 to 3.
        Assert.Equal({0, 1, 2, 3}, fontes("Registros").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Status"))).OrderBy(Function(s) s))
        Assert.Equal(1, fontes("erros").Rows.Count)

        ' The label prints only the pending records: just 11/2021, the act in the database but not
        ' in the CSV, and with it none of the read's errors.
        Clica(Tela.lbcRegistrosPendentes)
        fontes = Relatorio("Documento de Atos Normativos.mrt")
        Assert.Equal("11", fontes("Registros").Rows.Cast(Of DataRow).Single()("Numero"))
        Assert.Equal(0, fontes("erros").Rows.Count)
        Assert.Empty(Mensagens)
    End Sub

    <Fact>
    Public Sub SemRegistrosOuSemPendentesNaoHaRelatorio()
        ' Both seeded acts appear in the CSV, so nothing is left pending for the label to print.
        LeAtos(172, "Vila Nova;" & Entidade & ";10;2020;Lei;" & d1 & ";" & d1, "Vila Nova;" & Entidade & ";11;2021;Decreto;" & d1 & ";" & d1)
        Clica(Tela.lbcRegistrosPendentes)
        ' Switching to a mode that has read nothing leaves Imprimir with no records at all.
        Menu("ConcursoPublicoEfetivoElement")
        Clica(Tela.ImprimirButton)
        Assert.Equal({"Não há registros pendentes para imprimir!", "Não há registros para imprimir!"}, Mensagens)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Text.EndsWith(".mrt"))
    End Sub

    <Fact>
    Public Sub CadaLeituraImprimeSoOsSeusErros()
        Ambiente.Prepara()
        CadSis.CodFirma = 174
        ' Function 40 and employee 1 with TIPMOVTO 7 give the Quadro de Pessoal read one error and
        ' the Aposentados read one record.
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,GERAAUDESP,TIPOCADASTRO) VALUES (1,174,@ano,@mes,40,'VIGIA',1,2)", New With {.ano = AnoTeste, .mes = MesTeste})
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF) VALUES (1,174,1,'JOANA','45645645645')")
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,ATIVID,TIPMOVTO) VALUES (1,174,@ano,@mes,1,0,7)", New With {.ano = AnoTeste, .mes = MesTeste})
        Menu("quadroPessoalElement")
        Tela.agruparFirmasCheckBox.Checked = False
        Clica(Tela.LerCSVButton)
        Assert.Equal(1, CadSis.dtErro.Rows.Count)

        ' The second read must replace dtErro: its report shows JOANA with no errors, though the
        ' first read left one.
        Menu("aposentadoPensionistaElement")
        Clica(Tela.LerCSVButton)
        Clica(Tela.ImprimirButton)
        Dim fontes = Relatorio("Documento de Aposentados e Pensionistas.mrt")
        Assert.Equal("JOANA", fontes("Registros").Rows(0)("Nome"))
        Assert.Equal(0, fontes("erros").Rows.Count)
    End Sub

    <Fact>
    Public Sub LotacaoImprimeComOTituloDoDocumento()
        Ambiente.Prepara()
        CadSis.CodFirma = 175
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,GERAAUDESP,TIPOCADASTRO) VALUES (1,175,@ano,@mes,50,'MOTORISTA',1,2)", New With {.ano = AnoTeste, .mes = MesTeste})
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF) VALUES (1,175,1,'LUIS','78978978978')")
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,CGFUNCAO,ATIVID) VALUES (1,175,@ano,@mes,1,50,0)", New With {.ano = AnoTeste, .mes = MesTeste})
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO) VALUES (1,175,1,50,1,@d,@d)", New With {.d = New Date(2020, 1, 10)})
        Menu("lotacaoHistoricoElement")
        ' The click turns the source to the database, which holds the LOTACAOAGP row.
        Clica(Tela.CSVButton)
        Clica(Tela.LerCSVButton)
        Clica(Tela.ImprimirButton)
        Dim fontes = Relatorio("Documento de Lotação de Agente Público.mrt")
        Assert.Equal({"Documento de Lotação de Agente Público", "Código", "Descrição"}, fontes("Documento").Rows(0).ItemArray)
        Assert.Equal(1, fontes("Registros").Rows.Count)
    End Sub

    <Fact>
    Public Sub HistoricoDeLotacaoImprimeAsFuncoesSemHistorico()
        Ambiente.Prepara()
        CadSis.CodFirma = 173
        ' Mode 5, submode 2 (the history tab) is set directly, and Imprimir runs with no read
        ' before it.
        CadSis.Modo = 5
        CadSis.SubModo = 2
        ' Both employees hold function 30, but only chapa 1 gets a LOTACAOAGP row, and nothing is
        ' inserted as history.
        Executa("INSERT INTO AFPAI09 (CODEMP,CODFIRMA,CHAPA,NOME,CPF) VALUES (1,173,1,'IVO','12312312312'), (1,173,2,'EVA','32132132132')")
        Executa("INSERT INTO AFPAI07 (CODEMP,CODFIRMA,ANO,MES,CHAPA,CGFUNCAO,FUNCDESCR,ATIVID) VALUES (1,173,@ano,@mes,1,30,'VIGIA',0), (1,173,@ano,@mes,2,30,'VIGIA',0)", New With {.ano = AnoTeste, .mes = MesTeste})
        Executa("INSERT INTO AFPAI06 (CODEMP,CODFIRMA,ANO,MES,CODFUN,DESCRICAO,GERAAUDESP) VALUES (1,173,@ano,@mes,30,'VIGIA',1)", New With {.ano = AnoTeste, .mes = MesTeste})
        Executa("INSERT INTO LOTACAOAGP (CODEMP,CODFIRMA,CHAPA,FUNCAO,TPREGISTRO,DTEXERCICIO,DTLOTACAO) VALUES (1,173,1,30,1,@d,@d)", New With {.d = New Date(2020, 1, 10)})

        Clica(Tela.ImprimirButton)
        ' Sorted by Chapa so that IVO (1) comes before EVA (2), whatever order the report lists
        ' them in.
        Dim erros = Relatorio("registros_inconsistentesLotacaoHistorico.mrt")("erros").Rows.Cast(Of DataRow).OrderBy(Function(r) r("Chapa")).ToList
        Assert.Equal({"1", "IVO", "30", "VIGIA", "Faltando Hístórico"}, erros(0).ItemArray)
        Assert.Equal({"2", "EVA", "30", "VIGIA", "Faltando Lotação, faltando Hístórico"}, erros(1).ItemArray)
        Assert.Equal({"Foram encontrados 2 erros!"}, Mensagens)
    End Sub

End Class
