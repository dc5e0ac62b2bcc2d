-- Sample for a new database of the SQL Server stand-in (stubs/SqlServer): one company (CODEMP 1)
-- and firm (CODFIRMA 1) with its AUDESP parameters, and the firm's rows for every month of the
-- current year, which dbPrincipal.CarregaVariaveis joins by the year and month the program
-- was started with.
INSERT INTO TbAudesp (CODEMP, CodFirma, Codigo, NomeEntidade, TipoEntidade, CadastroEntidade, GeraFirma, GeraFirmaVerba)
VALUES (1, 1, 6291, 'PREFEITURA MUNICIPAL DE VILA NOVA', 1, 12345, 0, 0);

INSERT INTO AFPAI02 (CODEMP, CODFIRMA, ANO, MES, NOMFIRMA, ENDER, Numero, Bairro, CIDADE, UF, CEP, CGC, DDD, DDDFONE, EMail)
SELECT 1, 1, YEAR(GETDATE()), m.MES, 'PREFEITURA MUNICIPAL DE VILA NOVA', 'PRACA DA MATRIZ', '100', 'CENTRO',
       'VILA NOVA', 'SP', '13000-000', '12.345.678/0001-90', '19', '3333-1000', 'prefeitura@vilanova.sp.gov.br'
FROM (SELECT 1 AS MES UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4 UNION ALL SELECT 5 UNION ALL SELECT 6
      UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9 UNION ALL SELECT 10 UNION ALL SELECT 11 UNION ALL SELECT 12) m;
