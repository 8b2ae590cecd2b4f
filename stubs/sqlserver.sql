-- Stands in for the ERP's SQL Server database: the T-SQL functions and operator that the
-- program's queries use and PostgreSQL lacks, and the ERP tables with just the columns the
-- program reads. Geral.AcessoDados rewrites the rest of the T-SQL before it gets here.
-- Text is citext, so = and LIKE compare without case, as SQL Server's default collation does.
-- Load into an empty database: psql -v ON_ERROR_STOP=1 -d valsanor -f stubs/sqlserver.sql

create extension if not exists citext;

-- '+' joins strings, NULL giving NULL.
create operator + (leftarg = text, rightarg = text, function = textcat);

-- 1 when SQL Server's ISNUMERIC answers 1: text some number type reads ('12', ' -1,5', '$3',
-- '1e3', and even '.' or '-'); 0 for '', 'abc' and NULL.
create function isnumeric(s text) returns int language sql immutable as $$
  select case when s ~ '^\s*[-+]?\$?[-+]?([0-9,]*\.?[0-9]*|[0-9]*\.?[0-9]+[eEdD][-+]?[0-9]+)\s*$'
    and s ~ '\S' then 1 else 0 end $$;

create function month(d timestamp) returns int language sql immutable as
  $$ select extract(month from d)::int $$;

-- Length without the trailing spaces.
create function len(s text) returns int language sql immutable as $$ select length(rtrim(s)) $$;

create table docgccab (tpdoc citext, ano smallint, serie citext, nnumdoc int, data timestamp,
  nvias smallint, areag smallint, tpterc smallint, sinalct smallint, natconta smallint,
  terceiro citext, vendedor citext, vnumdoc citext, totdoc numeric(19, 4));
create table docgclin (tpdocum citext, ano smallint, serie citext, nnumdoc int, numlinha int,
  artigo citext, descr citext, valor numeric(19, 4), valoro numeric(19, 4), linanu smallint,
  quant numeric(19, 4), ordoc citext, ornum int, orserie citext, orano smallint, orlin int);
create table u_isi_cdocgclin (tpdocum citext, ano smallint, serie citext, nnumdoc int,
  numlinha int, ccusto citext);
create table ccusto (cod citext, descr citext);
create table vendedor (codigo citext, nome citext, comissao numeric(19, 4));
create table clientes (codigo citext, nome citext, tipoa citext);
create table tiptera (codigo citext, descr citext);
create table u_isi_docgclin (tpdocum citext, ano smallint, serie citext, nnumdoc int,
  numlinha int, numjantes citext, marca citext, tamanho citext, refjante citext, cor citext,
  decapagem citext, modelo citext, matricula citext, tampas citext, numpneus citext,
  pneusnovos citext);
create table cldocgc (tipodoc citext, ano smallint, serie citext, ndoc int, cl03 smallint);
create table doccccab (tpdoc citext, ano smallint, seriepgt citext, numdoc int, data timestamp,
  nvias smallint, vlregul numeric(19, 4));
create table doccclin (tipod citext, numd int, seried citext, ano smallint, tpdocl citext,
  anol smallint, seriel citext, numdocl int, datavenc timestamp, datadoc timestamp,
  vlorig numeric(19, 4), vlpago numeric(19, 4));
create table tpdoc (codigo citext, entidade smallint, areag smallint, natconta smallint);
