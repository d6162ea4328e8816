-- The tables and columns 002_IxvoBex names, in their plainest working form for PostgreSQL through
-- psqlODBC, so the Informix-like SQL of the code runs unchanged: mwgen(name, step) hands out
-- numbers ('001' = next, '000' = current) and the view dossier carries a column today.
-- Numbers read through ConvertDbNullValues are integer/numeric (never a nullable bigint).

create table mwgen_teller (naam varchar(40) primary key, waarde bigint not null);
create function mwgen(naam varchar, stap varchar) returns bigint as $$
  insert into mwgen_teller values (naam, cast(stap as integer))
  on conflict (naam) do update set waarde = mwgen_teller.waarde + cast(stap as integer)
  returning waarde
$$ language sql;

create table dossier_tab (polis_id integer not null, dossier_nr integer, beheerder_ varchar(20),
  aanvrager1_id integer, aanvrager2_id integer);
create view dossier as select dossier_tab.*, current_date as today from dossier_tab;

create table instell (sectie varchar(40), naam varchar(60), waarde varchar(255));
create table fdncombinatie (fdncombinatie_id integer, wijzerbdbstatus_id integer, endpoint varchar(255),
  credentialstring varchar(255));
create table fdnverkeer (fdnverkeer_nr bigint, dossierid integer, loopid integer, status_kode integer,
  status_number text, aanvraag_nr varchar(40), logid_nr bigint);
create table fdnbnd (dossierid integer, aanvraag_nr varchar(40));
create table notificatie (notificatie_id varchar(20), datum timestamp, status varchar(20),
  fdnverkeer_id bigint, polis_id integer, opmerking text);
create table dagboek (log_id bigint, datum_aangem date, tijd_aangem timestamp, datum date, tijd timestamp,
  ruimte1 text, polis_id integer, gebruikerid varchar(20));

create table tabvrgrs (polis_id integer not null, volgnr integer not null, geboortedatum date,
  variabel integer not null default 0, finparams integer not null default 0,
  arbeidsstatus integer not null default 0, bedrijf_sd date);
create table algproduct (polis_id integer not null, productcode varchar(20),
  minimimlooptijd integer not null default 0, maximumlooptijd integer not null default 0,
  minimumleeftijd integer not null default 0, maximumleeftijdaanvraag integer not null default 0,
  maximumleeftijd integer not null default 0,
  minimumleenbedrag numeric(12,2) not null default 0, maximumleenbedrag numeric(12,2) not null default 0,
  aanfinancieren numeric(12,2) not null default 0, minimumaanfinancieren numeric(12,2) not null default 0);

create table aanvraag (polis_id integer, aflosvorm varchar(20), iban varchar(34), bestedingsdoel varchar(40),
  omschrijving varchar(255));
create table relatie (relatie_id integer, polis_id integer, volgnr integer, geslacht varchar(10),
  voorletters varchar(20), voornaam varchar(60), tussenvoegsel varchar(20), achternaam varchar(80),
  geboortedatum date, nationaliteit varchar(10), email varchar(120), telefoon varchar(20),
  burg_staat varchar(10), kinderen integer);
create table adres (relatie_id integer, straat varchar(80), huisnummer varchar(10), toevoeging varchar(10),
  postcode varchar(10), woonplaats varchar(60), sinds date);
create table inkomen (inkomen_id integer, relatie_id integer, soort varchar(40), component varchar(40),
  bedrag numeric(12,2), frequentie integer, werkgever_id integer);
create table werkgever (werkgever_id integer, relatie_id integer, naam varchar(120), categorie varchar(10),
  rechtsvorm varchar(40), in_dienst date, uit_dienst date);
create table uitgaven (uitgave_id integer, relatie_id integer, soort varchar(40), bedrag numeric(12,2),
  frequentie integer);
create table lening (lening_id integer, relatie_id integer, soort varchar(40), bedrag numeric(12,2),
  frequentie integer);
create table kredieten (krediet_id integer, polis_id integer, maatschappij varchar(120),
  contractnummer varchar(40), soort varchar(40), limiet numeric(12,2), termijn numeric(12,2), saldo numeric(12,2));
create table bezittingen (bezitting_id integer, polis_id integer, soort varchar(20));

-- Look-ups of GetSingleValue(column, value)
create table tabelregels (tabel varchar(20), regel varchar(10), omschrijving varchar(60));
create table vxaafi_sbi (categorie varchar(10), omschrijving varchar(120));
create table periodicity (code varchar(10), omschrijving varchar(20));
