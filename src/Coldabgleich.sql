-- Coldabgleich database (PostgreSQL). The databases EDOKA, EDOKA_ZV and EDOKA_HOST are schemas of
-- the same name; the tables of the Coldabgleich database (the documents loaded from the COLD
-- archive and the comparison tables of one range) stand in the default schema. The stored
-- procedures that Form1 calls are functions here; the SQL Server stand-in in stubs/ runs a call
-- of P(@a, @b) as "select * from P(@p1, @p2)". The scripts that they write are for SQL Server.

create schema edoka;
create schema edoka_zv;
create schema edoka_host;

-- The business partners (BP) known to EDOKA.
create table edoka.partner (nrpar00 text primary key);

-- A ZV-Beleg's key is nrdot00 + nrauf00 + nrdoc00. zvbelege_import holds those of the archive.
create table edoka_zv.zvbelege_data (nrdot00 text not null, nrauf00 text not null, nrdoc00 text not null,
                                     nrpar00 text, datum date not null);
create table zvbelege_import (like edoka_zv.zvbelege_data);
create table tmp_zv (like edoka_zv.zvbelege_data);
create table tmp_zv_edoka (like edoka_zv.zvbelege_data);
create table tmp_zv_doppelte (like edoka_zv.zvbelege_data);
create table tmp_zv_attribut (nrdot00 text, nrauf00 text, nrdoc00 text);

-- A HOST document's key is dokumentid; valuta is yyyyMMdd. host_dokument_import holds those of
-- the archive.
create table edoka_host.host_dokument_data (dokumentid text not null, valuta text not null,
                                            inrpar00_inhaber text, inrpar00_zusteller text);
create table host_dokument_import (like edoka_host.host_dokument_data);
create table tmp_host (like edoka_host.host_dokument_data);
create table tmp_host_edoka (like edoka_host.host_dokument_data);
create table tmp_host_doppelte (like edoka_host.host_dokument_data);
create table tmp_host_attribut (dokumentid text);

-- A T-SQL string literal, apostrophes doubled.
create function sql_text(wert text) returns text language sql immutable as $$
  select '''' || replace(wert, '''', '''''') || ''''
$$;

-- One INSERT that takes a document by its key from the bracketed table, which the program
-- swaps for the import table.
create function zv_script_insert(tabelle text, nrdot00 text, nrauf00 text, nrdoc00 text) returns text language sql immutable as $$
  select 'insert into edoka_zv.dbo.zvbelege_data (nrdot00, nrauf00, nrdoc00, nrpar00, datum) select nrdot00, nrauf00, nrdoc00, nrpar00, datum from ['
         || tabelle || '] where nrdot00=' || sql_text(nrdot00) || ' and nrauf00=' || sql_text(nrauf00) || ' and nrdoc00=' || sql_text(nrdoc00)
$$;

create function host_script_insert(tabelle text, dokumentid text) returns text language sql immutable as $$
  select 'insert into edoka_host.dbo.host_dokument_data (dokumentid, valuta, inrpar00_inhaber, inrpar00_zusteller) select dokumentid, valuta, inrpar00_inhaber, inrpar00_zusteller from ['
         || tabelle || '] where dokumentid=' || sql_text(dokumentid)
$$;

-- ZV-Belege ---------------------------------------------------------------------------------

create function zv_gen_compare_tables(von timestamp, bis timestamp) returns void language sql as $$
  truncate tmp_zv, tmp_zv_edoka;
  insert into tmp_zv select * from zvbelege_import where datum between von and bis;
  insert into tmp_zv_edoka select * from edoka_zv.zvbelege_data where datum between von and bis;
$$;

create function zv_fehlende_dokumente_edoka_zv() returns table (nrdot00 text, nrauf00 text, nrdoc00 text, nrpar00 text, datum text) language sql as $$
  select a.nrdot00, a.nrauf00, a.nrdoc00, a.nrpar00, a.datum::text from tmp_zv a
  where not exists (select 1 from tmp_zv_edoka e where e.nrdot00 = a.nrdot00 and e.nrauf00 = a.nrauf00 and e.nrdoc00 = a.nrdoc00)
  order by 1, 2, 3
$$;

create function zv_script_insert_fehlende_dokumente() returns table (anweisung text) language sql as $$
  select zv_script_insert('tmp_zv', f.nrdot00, f.nrauf00, f.nrdoc00) from zv_fehlende_dokumente_edoka_zv() f
$$;

create function zv_ueberzaehlige_dokumente_edoka_zv() returns table (nrdot00 text, nrauf00 text, nrdoc00 text) language sql as $$
  select distinct e.nrdot00, e.nrauf00, e.nrdoc00 from tmp_zv_edoka e
  where not exists (select 1 from tmp_zv a where a.nrdot00 = e.nrdot00 and a.nrauf00 = e.nrauf00 and a.nrdoc00 = e.nrdoc00)
  order by 1, 2, 3
$$;

-- fnkt 1 keeps every copy of the documents whose key occurs more than once in tmp_zv_doppelte;
-- both functions return those copies ordered by key, with the INSERT for each in column 0.
create function zv_doppelte_dokumente_edoka_zv(fnkt integer) returns table (anweisung text, nrdot00 text, nrauf00 text, nrdoc00 text, nrpar00 text, datum text) language sql as $$
  delete from tmp_zv_doppelte where fnkt = 1;
  insert into tmp_zv_doppelte select e.* from tmp_zv_edoka e
  where fnkt = 1 and (select count(*) from tmp_zv_edoka d where d.nrdot00 = e.nrdot00 and d.nrauf00 = e.nrauf00 and d.nrdoc00 = e.nrdoc00) > 1;
  select zv_script_insert('tmp_zv_doppelte', d.nrdot00, d.nrauf00, d.nrdoc00), d.nrdot00, d.nrauf00, d.nrdoc00, d.nrpar00, d.datum::text
  from tmp_zv_doppelte d order by 2, 3, 4;
$$;

-- fnkt 1 finds the documents that both sides hold with other attributes; fnkt 2 returns their
-- archive values and fnkt 3 their EDOKA values, one row per key in key order.
create function zv_attributvergleich(fnkt integer) returns table (quelle text, nrdot00 text, nrauf00 text, nrdoc00 text, nrpar00 text, datum text) language sql as $$
  delete from tmp_zv_attribut where fnkt = 1;
  insert into tmp_zv_attribut select distinct a.nrdot00, a.nrauf00, a.nrdoc00
  from tmp_zv a join tmp_zv_edoka e on e.nrdot00 = a.nrdot00 and e.nrauf00 = a.nrauf00 and e.nrdoc00 = a.nrdoc00
  where fnkt = 1 and (a.nrpar00, a.datum) is distinct from (e.nrpar00, e.datum);
  select distinct on (s.nrdot00, s.nrauf00, s.nrdoc00) s.quelle, s.nrdot00, s.nrauf00, s.nrdoc00, s.nrpar00, s.datum::text
  from (select 'COLD' as quelle, a.* from tmp_zv a where fnkt = 2 union all select 'EDOKA', e.* from tmp_zv_edoka e where fnkt = 3) s
  join tmp_zv_attribut k on k.nrdot00 = s.nrdot00 and k.nrauf00 = s.nrauf00 and k.nrdoc00 = s.nrdoc00
  order by s.nrdot00, s.nrauf00, s.nrdoc00;
$$;

create function zv_nicht_zugeordnete_dokumente(fnkt integer = 1) returns table (nrdot00 text, nrauf00 text, nrdoc00 text, nrpar00 text) language sql as $$
  select e.nrdot00, e.nrauf00, e.nrdoc00, e.nrpar00 from tmp_zv_edoka e
  where not exists (select 1 from edoka.partner p where p.nrpar00 = e.nrpar00)
  order by 1, 2, 3
$$;

-- HOST-Dokumente ----------------------------------------------------------------------------

create function host_gen_compare_tables(von text, bis text) returns void language sql as $$
  truncate tmp_host, tmp_host_edoka;
  insert into tmp_host select * from host_dokument_import where valuta between von and bis;
  insert into tmp_host_edoka select * from edoka_host.host_dokument_data where valuta between von and bis;
$$;

create function host_fehlende_dokumente_edoka_host() returns table (dokumentid text, valuta text, inrpar00_inhaber text, inrpar00_zusteller text) language sql as $$
  select a.* from tmp_host a where not exists (select 1 from tmp_host_edoka e where e.dokumentid = a.dokumentid) order by 1
$$;

create function host_script_insert_fehlende_dokumente() returns table (anweisung text) language sql as $$
  select host_script_insert('tmp_host', f.dokumentid) from host_fehlende_dokumente_edoka_host() f
$$;

create function host_ueberzaehlige_dokumente_edoka_host() returns table (dokumentid text) language sql as $$
  select distinct e.dokumentid from tmp_host_edoka e where not exists (select 1 from tmp_host a where a.dokumentid = e.dokumentid) order by 1
$$;

-- fnkt 1 keeps every copy of the documents whose dokumentid occurs more than once in
-- tmp_host_doppelte and returns one row per document; fnkt 2 returns one row per copy, ordered
-- by dokumentid. Column 0 holds the INSERT.
create function host_doppelte_dokumente_edoka_host(fnkt integer) returns table (anweisung text, dokumentid text) language sql as $$
  delete from tmp_host_doppelte where fnkt = 1;
  insert into tmp_host_doppelte select e.* from tmp_host_edoka e
  where fnkt = 1 and (select count(*) from tmp_host_edoka d where d.dokumentid = e.dokumentid) > 1;
  select distinct host_script_insert('tmp_host_doppelte', d.dokumentid), d.dokumentid from tmp_host_doppelte d where fnkt = 1
  union all
  select host_script_insert('tmp_host_doppelte', d.dokumentid), d.dokumentid from tmp_host_doppelte d where fnkt = 2
  order by 2;
$$;

create function host_attributvergleich(fnkt integer) returns table (quelle text, dokumentid text, valuta text, inrpar00_inhaber text, inrpar00_zusteller text) language sql as $$
  delete from tmp_host_attribut where fnkt = 1;
  insert into tmp_host_attribut select distinct a.dokumentid from tmp_host a join tmp_host_edoka e on e.dokumentid = a.dokumentid
  where fnkt = 1 and (a.valuta, a.inrpar00_inhaber, a.inrpar00_zusteller) is distinct from (e.valuta, e.inrpar00_inhaber, e.inrpar00_zusteller);
  select distinct on (s.dokumentid) s.quelle, s.dokumentid, s.valuta, s.inrpar00_inhaber, s.inrpar00_zusteller
  from (select 'COLD' as quelle, a.* from tmp_host a where fnkt = 2 union all select 'EDOKA', e.* from tmp_host_edoka e where fnkt = 3) s
  join tmp_host_attribut k on k.dokumentid = s.dokumentid
  order by s.dokumentid;
$$;

-- fnkt 1 lists the documents whose Inhaber is no partner, fnkt 2 those whose Zusteller is none.
create function host_nicht_zugeordnete_dokumente(fnkt integer) returns table (dokumentid text, inrpar00_inhaber text, inrpar00_zusteller text) language sql as $$
  select e.dokumentid, e.inrpar00_inhaber, e.inrpar00_zusteller from tmp_host_edoka e
  where not exists (select 1 from edoka.partner p where p.nrpar00 = case fnkt when 1 then e.inrpar00_inhaber else e.inrpar00_zusteller end)
  order by 1
$$;
