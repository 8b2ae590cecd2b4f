-- Test data, loaded by BaseDados after stubs/sqlserver.sql. Year 2026.
-- ANO: centres CC1 'Obras' (Jan 300+100-30 = 370, Mar 20), CC2 with no Ccusto row (Jan 200),
--   CC3 'Loja' (Mar 50); FT A/14 cancelled (nvias -1) and FT 2025 stay out.
-- PROD: orders OR A/5 (05-01, two lines), A/9 (15-01), A/6 (31-01), A/7 (01-02), A/10..12
--   (Oct..Dec); guide GTC A/7 (20-01) takes OR A/5 line 1 and OR A/9; FT A/12 invoices the guide.
-- COMISS: receipt REC A/1 (10-03) pays 250 of FT A/12's 1000, all of FS A/2 (a type that
--   ExcluirRecibos leaves out) and NC A/3 (a type VerificaFT does not find).
insert into ccusto values ('CC1', 'Obras'), ('CC3', 'Loja');
insert into vendedor values ('V1', 'Ana D''Abreu', 5), ('V2', 'Rui', 10);
insert into clientes values ('C1', 'Auto Lda', 'T1'), ('C2', 'Pneus D''Ouro', 'T2'), ('C3', 'Sem Tipo', null);
insert into tiptera values ('T1', '2,50'), ('T2', '3');
insert into tpdoc values ('FT', 2, 4, 1), ('FS', 2, 4, 1), ('NC', 2, 4, 2);
-- tpdoc, ano, serie, nnumdoc, data, nvias, areag, tpterc, sinalct, natconta, terceiro, vendedor, vnumdoc, totdoc
insert into docgccab values
 ('FT', 2026, 'A', 12, '2026-01-10', 0, 4, 1, 0, 1, 'C1', 'V1', 'FT A/12', 600),
 ('NC', 2026, 'A', 3, '2026-01-20', 0, 4, 1, 1, 1, 'C1', 'V1', 'NC A/3', 30),
 ('FT', 2026, 'A', 13, '2026-03-05', 0, 4, 1, 0, 1, 'C2', 'V2', 'FT A/13', 70),
 ('FT', 2026, 'A', 14, '2026-02-07', -1, 4, 1, 0, 1, 'C1', 'V1', 'FT A/14', 999),
 ('FT', 2025, 'A', 9, '2025-01-10', 0, 4, 1, 0, 1, 'C1', 'V1', 'FT A/9', 999),
 ('FS', 2026, 'A', 2, '2026-01-15', 0, 4, 1, 0, 1, 'C1', 'V1', 'FS A/2', 100),
 ('OR', 2026, 'A', 5, '2026-01-05', 0, 1, 1, 0, 1, 'C1', 'V1', 'OR A/5', 400),
 ('OR', 2026, 'A', 9, '2026-01-15', 0, 1, 1, 0, 1, 'C2', 'V2', 'OR A/9', 40),
 ('OR', 2026, 'A', 6, '2026-01-31', 0, 1, 1, 0, 1, 'C2', 'V2', 'OR A/6', 80),
 ('OR', 2026, 'A', 7, '2026-02-01', 0, 1, 1, 0, 1, 'C3', 'V1', 'OR A/7', 60),
 ('OR', 2026, 'A', 10, '2026-10-03', 0, 1, 1, 0, 1, 'C1', 'V1', 'OR A/10', 10),
 ('OR', 2026, 'A', 11, '2026-11-03', 0, 1, 1, 0, 1, 'C1', 'V1', 'OR A/11', 10),
 ('OR', 2026, 'A', 12, '2026-12-03', 0, 1, 1, 0, 1, 'C2', 'V2', 'OR A/12', 10),
 ('GTC', 2026, 'A', 7, '2026-01-20', 0, 1, 1, 0, 1, 'C1', 'V1', 'GTC A/7', 340);
-- tpdocum, ano, serie, nnumdoc, numlinha, artigo, descr, valor, valoro, linanu, quant, ordoc, ornum, orserie, orano, orlin
insert into docgclin values
 ('FT', 2026, 'A', 12, 1, 'ART1', 'Jantes', 300, 300, 0, 1, 'GTC', 7, 'A', 2026, 1),
 ('FT', 2026, 'A', 12, 2, 'ART2', 'Tampas', 100, 100, 0, 1, 'GTC', 7, 'A', 2026, 2),
 ('FT', 2026, 'A', 12, 3, 'ART3', 'Pintura', 200, 200, 0, 1, '', 0, '', 0, 0),
 ('FT', 2026, 'A', 12, 4, '', 'Obs.', 0, 0, 0, 0, '', 0, '', 0, 0),
 ('NC', 2026, 'A', 3, 1, 'ART1', 'Devolução', 30, 30, 0, 1, '', 0, '', 0, 0),
 ('FT', 2026, 'A', 13, 1, 'ART3', 'Pintura', 50, 50, 0, 1, '', 0, '', 0, 0),
 ('FT', 2026, 'A', 13, 2, 'ART1', 'Jantes', 20, 20, 0, 1, '', 0, '', 0, 0),
 ('FT', 2026, 'A', 14, 1, 'ART1', 'Jantes', 999, 999, 0, 1, '', 0, '', 0, 0),
 ('FT', 2025, 'A', 9, 1, 'ART1', 'Jantes', 999, 999, 0, 1, '', 0, '', 0, 0),
 ('FS', 2026, 'A', 2, 1, 'ART9', 'Serviço', 100, 100, 0, 1, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 5, 1, 'ART1', 'Jantes', 300, 300, 0, 0, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 5, 2, 'ART2', 'Tampas', 100, 100, 0, 1, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 9, 1, 'ART1', 'Jantes', 40, 40, 0, 1, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 6, 1, 'ART1', 'Jantes', 80, 80, 0, 2, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 7, 1, 'ART1', 'Jantes', 60, 60, 0, 1, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 10, 1, 'ART1', 'Jantes', 10, 10, 0, 1, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 11, 1, 'ART1', 'Jantes', 10, 10, 0, 1, '', 0, '', 0, 0),
 ('OR', 2026, 'A', 12, 1, 'ART1', 'Jantes', 10, 10, 0, 1, '', 0, '', 0, 0),
 ('GTC', 2026, 'A', 7, 1, 'ART1', 'Jantes', 300, 300, 0, 1, 'OR', 5, 'A', 2026, 1),
 ('GTC', 2026, 'A', 7, 2, 'ART1', 'Jantes', 40, 40, 0, 1, 'OR', 9, 'A', 2026, 1);
insert into u_isi_cdocgclin values ('FT', 2026, 'A', 12, 1, 'CC1'), ('FT', 2026, 'A', 12, 2, 'CC1'),
 ('FT', 2026, 'A', 12, 3, 'CC2'), ('NC', 2026, 'A', 3, 1, 'CC1'), ('FT', 2026, 'A', 13, 1, 'CC3'),
 ('FT', 2026, 'A', 13, 2, 'CC1'), ('FT', 2026, 'A', 14, 1, 'CC1'), ('FT', 2025, 'A', 9, 1, 'CC1');
-- tpdocum, ano, serie, nnumdoc, numlinha, numjantes, marca, tamanho, refjante, cor, decapagem, modelo, matricula, tampas, numpneus, pneusnovos
insert into u_isi_docgclin values
 ('OR', 2026, 'A', 5, 1, '4', 'BMW', '18', 'R1', 'Preto', 'S', 'X5', 'AA-11-BB', '4', '4', '2'),
 ('OR', 2026, 'A', 5, 2, '', 'Audi', '17', 'R2', 'Prata', 'N', 'A4', 'CC-22-DD', 'abc', '.', ''),
 ('OR', 2026, 'A', 9, 1, '1', 'Seat', '16', 'R3', 'Branco', 'N', 'Ibiza', 'GG-44-HH', '', '', null),
 ('OR', 2026, 'A', 6, 1, '2', 'bmw', '19', 'R4', 'Preto', 'S', 'X3', 'EE-33-FF', '12', '', ''),
 ('OR', 2026, 'A', 7, 1, '1', 'Opel', '15', 'R5', 'Azul', 'N', 'Corsa', 'II-55-JJ', '', '', ''),
 ('OR', 2026, 'A', 10, 1, '1', 'BMW', '18', 'R1', 'Preto', 'N', 'X1', 'KK-66-LL', '', '', ''),
 ('OR', 2026, 'A', 11, 1, '2', 'BMW', '18', 'R1', 'Preto', 'N', 'X1', 'KK-66-LL', '', '', ''),
 ('OR', 2026, 'A', 12, 1, '3', 'Audi', '17', 'R2', 'Prata', 'N', 'A3', 'MM-77-NN', '', '', ''),
 ('GTC', 2026, 'A', 7, 1, '4', 'BMW', '18', 'R1', 'Preto', 'S', 'X5', 'AA-11-BB', '', '', ''),
 ('GTC', 2026, 'A', 7, 2, '1', 'Seat', '16', 'R3', 'Branco', 'N', 'Ibiza', 'GG-44-HH', '', '', '');
insert into cldocgc values ('OR', 2026, 'A', 5, 0), ('OR', 2026, 'A', 6, 1);
insert into doccccab values ('REC', 2026, 'A', 1, '2026-03-10', 0, 380);
-- tipod, numd, seried, ano, tpdocl, anol, seriel, numdocl, datavenc, datadoc, vlorig, vlpago
insert into doccclin values
 ('REC', 1, 'A', 2026, 'FT', 2026, 'A', 12, '2026-02-10', '2026-01-10', 1000, 250),
 ('REC', 1, 'A', 2026, 'FS', 2026, 'A', 2, '2026-02-15', '2026-01-15', 100, 100),
 ('REC', 1, 'A', 2026, 'NC', 2026, 'A', 3, '2026-02-20', '2026-01-20', 30, 30);
