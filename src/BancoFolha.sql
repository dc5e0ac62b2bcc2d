-- Payroll database schema: every table and column GeraXML reads or writes (SQL Server T-SQL).
-- Run it in the payroll database. [FolhaAuxiliar] is a second database that only holds the
-- table of item codes (CodigoTabela).
-- TbAudesp is created without CaminhoXSD: the program adds that column itself
-- (AudespBusiness.AlteraTableTbAudesp).
-- Column names are spelled as the program reads them from "SELECT *" rows (e.g. TbAudesp.Codigo,
-- CadastroEntidade; AFPAI06.DESCRICAO; LOTACAOAGP.SITUACAO, FUNCAOGOVERNO). Some columns are
-- written unqualified in joins, so the other joined tables must not have a column of that name:
-- AFPAI03 has no CHAPA, MOVTO or VALVENDES; HistoricoVagas no PROVIMENTO; LOTACAOAGP no
-- DESCRICAO or DTDEMISSAO; AFPAI09 no DESCRICAO, FUNCAO or DTDEMISSAO; TipoCalculo no MOVTO,
-- CodEmp, codfirma, ano or mes.

CREATE DATABASE FolhaAuxiliar;
GO

-- AUDESP parameters of each company and firm
CREATE TABLE TbAudesp (
    CODEMP int NOT NULL,
    CodFirma int NOT NULL,
    Codigo int NULL,
    NomeEntidade nvarchar(100) NULL,
    TipoEntidade int NULL,
    CadastroEntidade int NULL,
    GeraFirma int NULL,
    GeraFirmaVerba int NULL
);

-- Firm (employer) of each period
CREATE TABLE AFPAI02 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    NOMFIRMA nvarchar(60) NULL,
    ENDER nvarchar(60) NULL,
    Numero nvarchar(10) NULL,
    Bairro nvarchar(40) NULL,
    CIDADE nvarchar(40) NULL,
    UF nvarchar(2) NULL,
    CEP nvarchar(9) NULL,
    CGC nvarchar(18) NULL,
    DDD nvarchar(4) NULL,
    DDDFONE nvarchar(15) NULL,
    EMail nvarchar(80) NULL
);

-- Pay items (verbas) of each period
CREATE TABLE AFPAI03 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    CODVENDES int NOT NULL,
    DesDet nvarchar(60) NULL,
    TipoVerba int NULL,
    CODTAB int NULL,
    GeraAudesp int NULL
);

-- Banks
CREATE TABLE AFPAI04 (
    CODEMPRESA int NOT NULL,
    CODBANCO int NOT NULL,
    COD_BANCO nvarchar(3) NULL
);

-- Posts and functions (cargos/funções) of each period
CREATE TABLE AFPAI06 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    CODFUN int NOT NULL,
    DESCRICAO nvarchar(60) NULL,
    CodigoTCE nvarchar(20) NULL,
    GERAAUDESP int NULL,
    PROVIMENTO int NULL,
    TIPOCADASTRO int NULL,
    CargoPolitico int NULL,
    ExercicioAtividade int NULL,
    Regime int NULL,
    VAGAS int NULL,
    FuncaoAtiva int NULL
);

-- Employees of each period
CREATE TABLE AFPAI07 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    CHAPA int NOT NULL,
    CGFUNCAO int NULL,
    FUNCDESCR nvarchar(60) NULL,
    FuncaoComissao int NULL,
    DescricaoFComissao nvarchar(60) NULL,
    DTAADMISSAO datetime NULL,
    DTDEMISSAO datetime NULL,
    ATIVID int NULL,
    TIPMOVTO int NULL,
    TIPOPREV int NULL,
    CargoOrigem nvarchar(20) NULL,
    AudespPensao datetime NULL,
    NaoGeraAposentado int NULL,
    fxsal_fc_calc bit NULL,
    Entidade nvarchar(10) NULL,
    Municipio nvarchar(10) NULL,
    TetoConstitucional int NULL,
    Processo nvarchar(30) NULL,
    RegimeJuridico int NULL,
    NROCONTA nvarchar(20) NULL,
    Agencia nvarchar(10) NULL,
    BCOPagto int NULL,
    MotivoRenuncia nvarchar(60) NULL
);

-- Employees (personal data)
CREATE TABLE AFPAI09 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    CHAPA int NOT NULL,
    NOME nvarchar(70) NULL,
    CPF nvarchar(14) NULL,
    PIS nvarchar(14) NULL,
    RG nvarchar(20) NULL,
    DTNASC datetime NULL,
    SEXO nvarchar(1) NULL,
    NACRAIS int NULL,
    INSTRAIS nvarchar(2) NULL,
    SuperiorCompleto varchar(50) NULL,
    PensaoJudicial nvarchar(1) NULL,
    Qualificacao nvarchar(100) NULL,
    Especificar nvarchar(100) NULL
);

-- Calculated items: monthly payroll
CREATE TABLE AFPAI12 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    CHAPA int NOT NULL,
    MOVTO int NOT NULL,
    CODVENDES int NOT NULL,
    VALVENDES decimal(15,2) NULL,
    HVENDES decimal(10,2) NULL
);

-- Calculated items: 13th salary
CREATE TABLE AFPAI16 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    CHAPA int NOT NULL,
    MOVTO int NOT NULL,
    CODVENDES int NOT NULL,
    VALVENDES decimal(15,2) NULL,
    HVENDES decimal(10,2) NULL
);

-- Calculated items: termination
CREATE TABLE AFPAI20 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    ANO int NOT NULL,
    MES int NOT NULL,
    CHAPA int NOT NULL,
    MOVTO int NOT NULL,
    CODVENDES int NOT NULL,
    VALVENDES decimal(15,2) NULL,
    HVENDES decimal(10,2) NULL
);

-- Leaves
CREATE TABLE AFPAI99 (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    CHAPA int NOT NULL,
    Tipo int NULL,
    RETORNO datetime NULL
);

-- Coat of arms of the entity (one row)
CREATE TABLE Brazao (
    Brazao varbinary(max) NULL,
    img nvarchar(max) NULL
);

-- Normative acts (atos normativos)
CREATE TABLE AtosNormativo (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    Numero int NULL,
    Ano int NULL,
    Tipo int NULL,
    Descricao nvarchar(255) NULL,
    DataPublicacao datetime NULL,
    DataVigencia datetime NULL,
    Usuario nvarchar(50) NULL,
    Maquina nvarchar(50) NULL,
    DataHora datetime NULL
);

-- Public competitions and selection processes
CREATE TABLE Concurso (
    ID int IDENTITY(1,1) NOT NULL,
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    NUMERO int NULL,
    ANO int NULL,
    DESCRICAO nvarchar(100) NULL,
    TIPO nvarchar(50) NULL,
    DATA datetime NULL,
    Validade datetime NULL,
    ProrrogadoData datetime NULL,
    DataPublicacaoEdital datetime NULL,
    DataPublicacaoListaClassificacao datetime NULL,
    DataAtoHomologacaoConcurso datetime NULL,
    DataValidadeInicial datetime NULL,
    DataPublicacaoHomologacao datetime NULL,
    MeioPublicacaoEdital nvarchar(100) NULL,
    PermiteAtribPontoTitulo nvarchar(1) NULL,
    VagasEspeciaisAfro decimal(5,2) NULL,
    VagasEspeciaisDef decimal(5,2) NULL,
    CodigoFatorArredondamento int NULL,
    CodigoResponsavelHomologacao int NULL
);

-- Admission data of each employee
CREATE TABLE TrabalhadorAdmissao (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    CHAPA int NOT NULL,
    IdConcurso int NULL,
    houveEntregaDeclaracaoBens nvarchar(1) NULL,
    DataPrazoDeterminado datetime NULL,
    admissaoTemporariaSemProcessoSeletivo int NULL,
    ClassificacaoConcurso int NULL,
    CodigoTipoGrupoEspecial int NULL
);

-- Person in charge of the electronic information (the last one counts)
CREATE TABLE ResponsavelInformacoesEletronica (
    Codigo int IDENTITY(1,1) NOT NULL,
    CPF nvarchar(14) NULL
);

-- History of the number of vacancies of each post
CREATE TABLE HistoricoVagas (
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    DTINCLUSAO datetime NULL,
    CODFUN int NOT NULL,
    TIPOALTERACAO int NULL,
    ATO nvarchar(255) NULL,
    TIPOATO int NULL,
    NUMEROATO int NULL,
    ANOATO int NULL,
    DATA datetime NULL,
    VAGAS int NULL,
    Maquina nvarchar(50) NULL,
    Usuario nvarchar(50) NULL,
    DataHora datetime NULL,
    DATAHISTORICO datetime NULL
);

-- Placement of public agents (TPREGISTRO 1) and its history (TPREGISTRO 2)
CREATE TABLE LOTACAOAGP (
    ID int IDENTITY(1,1) NOT NULL,
    CODEMP int NOT NULL,
    CODFIRMA int NOT NULL,
    CHAPA int NOT NULL,
    FUNCAO int NULL,
    TPREGISTRO int NULL,
    DTEXERCICIO datetime NULL,
    DTLOTACAO datetime NULL,
    DTHISTORICO datetime NULL,
    DTINCLUSAO datetime NULL,
    SITUACAO int NULL,
    FUNCAOGOVERNO int NULL,
    TipoAposentadoria int NULL,
    MunCedido int NULL,
    EntCedido int NULL,
    ExercicioAtividade int NULL,
    Usuario nvarchar(50) NULL,
    Maquina nvarchar(50) NULL,
    DataHora datetime NULL
);

-- Payroll movements (calculations) of each period
CREATE TABLE Movimento (
    Id int IDENTITY(1,1) NOT NULL,
    IdTipoCalculo int NOT NULL,
    MOVTO int NOT NULL,
    CodEmp int NOT NULL,
    codfirma int NOT NULL,
    ano int NOT NULL,
    mes int NOT NULL
);

-- Kinds of calculation
CREATE TABLE TipoCalculo (
    id int NOT NULL,
    Descricao nvarchar(50) NULL
);

-- Item codes of the AUDESP table (other database)
CREATE TABLE [FolhaAuxiliar].[dbo].CodigoTabela (
    CODIGO int NOT NULL,
    DESCRICAO nvarchar(100) NULL
);
